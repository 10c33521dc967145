/*
 * Send request layout: a location structure, uint priority and DCS codes, an address tagged
 * MarshalByValString(32), then send flags and the message size and offset.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct SmsSendRequestInternal
  {
    [MarshalByValStruct]
    public WWAN_SMS_LOCATION Location;
    public uint Priority;
    public uint SendDcs;

    [MarshalByValString(32)]
    public string Address;
    public uint SendFlags;
    public uint MsgSize;
    public uint MsgOffset;
  }

  #endregion
}
