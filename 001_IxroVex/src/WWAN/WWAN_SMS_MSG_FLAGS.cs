/*
 * Per-message bit flags, one bit each, so received, processed and validity markers can combine.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  [Flags]
  public enum WWAN_SMS_MSG_FLAGS : uint
  {
    RECEIVED		  = 0x00000001,
    PROCESSED		  = 0x00000002,
    ADDR_VALID		= 0x00000004,
    TIME_VALID		= 0x00000008
  }

  #endregion
}
