#region Namespaces

using System;

#endregion

namespace IxroVex.Serial
{
  #region Nested Types

  /// <summary>
  /// Passed with a serial port error notification; it carries no data.
  /// </summary>
  public class ErrorEventArgs : EventArgs
  {
  }

  #endregion
}
