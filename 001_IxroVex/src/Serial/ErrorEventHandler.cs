/*
 * Declares the handler signature for serial error events carrying ErrorEventArgs.
 */
#region Namespaces


#endregion

namespace IxroVex.Serial
{
  #region Delegates

  public delegate void ErrorEventHandler(object sender, ErrorEventArgs e);

  #endregion
}
