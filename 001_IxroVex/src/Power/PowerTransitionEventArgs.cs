#region Namespaces

using System;

#endregion

namespace IxroVex.Power
{
  #region Nested Types

  /// <summary>
  /// Passed with each power state change; Name is the name of the new power state.
  /// </summary>
  public class PowerTransitionEventArgs : EventArgs
  {
    private string name;

    public PowerTransitionEventArgs(string name)
    {
      this.name = name;
    }

    /// <summary>
    /// The power state's name as the system reports it; it may carry trailing NUL characters.
    /// </summary>
    public string Name
    {
      get { return name; }
    }
  }

  #endregion
}
