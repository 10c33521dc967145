/*
 * Declares the handler signature for events carrying ReceivedEventArgs data.
 */
#region Namespaces


#endregion

namespace IxroVex.Serial
{
  #region Delegates

  public delegate void ReceivedEventHandler(object sender, ReceivedEventArgs e);

  #endregion
}
