#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// Capabilities and fill level of one SMS mailbox.
  /// </summary>
  public class WWAN_SMS_MAILBOX_CAPS
  {
    public WWAN_SMS_MAILBOX MailboxCaps;
    public uint CurrentMessages;
    public uint MaxMessages;
  }

  #endregion
}
