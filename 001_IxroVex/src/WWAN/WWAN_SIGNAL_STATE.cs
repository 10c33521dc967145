#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// Signal strength and error rate, and the interval and threshold for signal indications.
  /// Marshalled as it is: four uints in this order.
  /// </summary>
  public class WWAN_SIGNAL_STATE
  {
    public uint Rssi;
    public uint ErrorRate;
    public uint RssiInterval;
    public uint RssiThreshold;
  }

  #endregion
}
