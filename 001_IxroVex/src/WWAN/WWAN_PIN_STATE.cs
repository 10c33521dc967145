#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// Current state of the device PIN system.
  /// </summary>
  public class WWAN_PIN_STATE
  {
    public WWAN_PIN_TYPE PinType;
    public WWAN_PIN_FORMAT PinFormat;
    public uint PinLengthMin;
    public uint PinLengthMax;
    public uint AttemptsRemaining;
  }

  #endregion
}
