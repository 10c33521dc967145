/*
 * Declares the handler signature for events carrying OrientationChangedEventArgs.
 */
#region Namespaces


#endregion

namespace IxroVex.Windows.Forms
{
  #region Delegates

  public delegate void OrientationChangedEventHandler(object sender,
    OrientationChangedEventArgs e);

  #endregion
}
