#region Namespaces

using System;

#endregion

namespace IxroVex.Power
{
  #region Enumerations

  /// <summary>
  /// Battery charge states, with the values of the Windows CE battery flags.
  /// </summary>
  public enum BatteryStatusValues
  {
    High = 0x01,
    Low = 0x02,
    Critical = 0x04,
    Charging = 0x08,
    NoBattery = 0x80,
    Unknown = 0xFF
  }

  #endregion
}
