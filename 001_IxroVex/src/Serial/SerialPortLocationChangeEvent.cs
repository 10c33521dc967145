#region Namespaces

using System;

#endregion

namespace IxroVex.Serial
{
  #region Nested Types

  /// <summary>
  /// Passed when a serial port changes location; it carries no data.
  /// </summary>
  public class SerialPortLocationChangeEvent : EventArgs
  {
  }

  #endregion
}
