/*
 * Read result layout holding location and timestamp structures tagged MarshalByValStruct, an
 * address tagged MarshalByValString(32), and uint flags, size, offset and priority fields for the
 * message.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct SmsReadResultInternal
  {
    [MarshalByValStruct]
    public WWAN_SMS_LOCATION Location;
    public uint ReadDcs;

    [MarshalByValStruct]
    public WWAN_SMS_TIMESTAMP Timestamp;
    public short notUsed;	// Structure alignment

    [MarshalByValString(32)]
    public string Address;
    public uint MsgFlags;
    public uint MsgSize;
    public uint MsgOffset;
    public uint Priority;
  }

  #endregion
}
