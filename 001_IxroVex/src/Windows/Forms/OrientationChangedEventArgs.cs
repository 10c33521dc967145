#region Namespaces

using System;

#endregion

namespace IxroVex.Windows.Forms
{
  #region Nested Types

  /// <summary>
  /// Passed with each screen orientation change; it carries no data.
  /// </summary>
  public class OrientationChangedEventArgs : EventArgs
  {
  }

  #endregion
}
