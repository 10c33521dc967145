#region Namespaces

using System;

#endregion

namespace IxroVex.Serial
{
  #region Nested Types

  /// <summary>
  /// Passed when a serial port is detached; it carries no data.
  /// </summary>
  public class SerialPortDetachedEvent : EventArgs
  {
  }

  #endregion
}
