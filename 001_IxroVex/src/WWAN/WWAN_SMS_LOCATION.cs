/*
 * Identifies a message by two 16-bit indexes, mailbox then message.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public struct WWAN_SMS_LOCATION
  {
    public short MailboxIndex;
    public short MessageIndex;
  }

  #endregion
}
