/*
 * SMS data coding schemes as single-bit flags, so a set of schemes fits in one uint value.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  [Flags]
  public enum WWAN_SMS_DCS : uint
  {
    DEFAULT		      = 0x00000001,
    GSM_7BIT		    = 0x00000002,
    ASCII_8BIT		  = 0x00000004,
    UNICODE_16BIT		= 0x00000008,
    BINARY_8BIT		  = 0x00000010,
    GSM_PDU		      = 0x00000020
  }

  #endregion
}
