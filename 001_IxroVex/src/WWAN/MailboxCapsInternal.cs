#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// One mailbox entry of the SMS caps list, 12 bytes; MailboxCaps holds a raw WWAN_SMS_MAILBOX
  /// value.
  /// </summary>
  internal struct MailboxCapsInternal
  {
    public uint MailboxCaps;
    public uint CurrentMessages;
    public uint MaxMessages;
  }

  #endregion
}
