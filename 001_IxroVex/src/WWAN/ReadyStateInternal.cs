/*
 * Ready state layout: a uint state, two strings tagged MarshalByValString(32), then count, size
 * and offset fields describing an ISDN list.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct ReadyStateInternal
  {
    public uint State;

    [MarshalByValString(32)]
    public string Imsi;

    [MarshalByValString(32)]
    public string Imei;

    public uint IsdnCount;
    public uint IsdnListSize;
    public uint IsdnListOffset;
  }

  #endregion
}
