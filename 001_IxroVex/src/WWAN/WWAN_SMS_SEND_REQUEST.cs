#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// A message to send, with the mailbox location to store it in.
  /// </summary>
  public class WWAN_SMS_SEND_REQUEST
  {
    public WWAN_SMS_LOCATION Location;
    public WWAN_SMS_PRIORITY Priority;
    public WWAN_SMS_DCS SendDcs;
    public string Address;
    public WWAN_SMS_SEND_FLAGS SendFlags;
    public byte[] MessageData;
  }

  #endregion
}
