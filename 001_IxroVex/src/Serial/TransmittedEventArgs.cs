#region Namespaces

using System;

#endregion

namespace IxroVex.Serial
{
  #region Nested Types

  /// <summary>
  /// Passed when data was sent on the serial port; it carries no data.
  /// </summary>
  public class TransmittedEventArgs : EventArgs
  {
  }

  #endregion
}
