#region Namespaces

using System;

#endregion

namespace IxroVex.Trigger
{
  #region Nested Types

  /// <summary>
  /// Passed with each trigger key event; it carries no data.
  /// </summary>
  public class TriggerEvent : EventArgs
  {
  }

  #endregion
}
