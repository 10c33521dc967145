#region Namespaces

using System;

#endregion

namespace IxroVex.Serial
{
  #region Nested Types

  /// <summary>
  /// Passed when a serial port is attached; it carries no data.
  /// </summary>
  public class SerialPortAttachedEvent : EventArgs
  {
  }

  #endregion
}
