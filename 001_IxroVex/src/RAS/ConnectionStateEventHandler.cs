/*
 * Declares the handler signature for events carrying ConnectionStateEventArgs data.
 */
namespace IxroVex.RAS
{
  #region Delegates

  public delegate void ConnectionStateEventHandler(object sender,
    ConnectionStateEventArgs e);

  #endregion
}
