/*
 * SMS capabilities: a uint SupportedDcs value plus count, size and offset fields for a mailbox
 * list.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct SmsCapsInternal
  {
    public uint SupportedDcs;
    public uint MailboxCount;
    public uint MailboxListSize;
    public uint MailboxListOffset;
  }

  #endregion
}
