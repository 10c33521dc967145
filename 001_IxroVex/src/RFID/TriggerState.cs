namespace IxroVex.RFID
{
  #region Enumerations

  /// <summary>
  /// Indicates the current state of the trigger on a peripheral RFID device.
  /// </summary>
  public enum TriggerState
  {
    /// <summary>
    /// Down is 0, so a default-initialized value reads as pressed.
    /// </summary>
    Down = 0x00000000,
    Up = 0x00000001
  }

  #endregion
}
