#region Namespaces

using System;

#endregion

namespace IxroVex.RAS
{
  #region Nested Types

  /// <summary>
  /// Passed with each change of dial-up connection state; it carries no data.
  /// </summary>
  public class ConnectionStateEventArgs : EventArgs
  {
  }

  #endregion
}
