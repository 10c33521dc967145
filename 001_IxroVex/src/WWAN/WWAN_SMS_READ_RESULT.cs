/*
 * Plain data for one message read from a mailbox: where it was stored, its timestamp, sender
 * address, flags, priority and raw bytes.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// A message read from a mailbox.
  /// </summary>
  public class WWAN_SMS_READ_RESULT
  {
    public WWAN_SMS_LOCATION Location;
    public WWAN_SMS_DCS ReadDcs;
    public WWAN_SMS_TIMESTAMP Timestamp;
    public string Address;
    public WWAN_SMS_MSG_FLAGS MsgFlags;
    public WWAN_SMS_PRIORITY Priority;
    public byte[] MessageData;
  }

  #endregion
}
