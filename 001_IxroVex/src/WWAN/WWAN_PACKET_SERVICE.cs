#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// Packet data service state; DataClass holds WWAN_DATA_CLASS bits.
  /// </summary>
  public class WWAN_PACKET_SERVICE
  {
    public WWAN_ATTACH_STATE AttachState;
    public uint DataClass;
  }

  #endregion
}
