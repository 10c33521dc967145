/*
 * Send option bit flags, one bit each, combinable with OR into a single uint.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  [Flags]
  public enum WWAN_SMS_SEND_FLAGS : uint
  {
    STORE		      = 0x00000001,
    ALLOW_ESC		    = 0x00000002,
    ALPHA_ADR		    = 0x00000004,
    CHECK_LEN		    = 0x00000008
  }

  #endregion
}
