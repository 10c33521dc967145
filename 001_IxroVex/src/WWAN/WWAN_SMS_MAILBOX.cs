/*
 * Mailbox property flags, one bit each, so a mailbox can carry several.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  [Flags]
  public enum  WWAN_SMS_MAILBOX : uint
  {
    WRITABLE		= 0x00000001,
    SIM			    = 0x00000002,
    MODEM			  = 0x00000004
  }

  #endregion
}
