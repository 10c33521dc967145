/*
 * Declares the handler signature for events carrying TransmittedEventArgs data.
 */
#region Namespaces


#endregion

namespace IxroVex.Serial
{
  #region Delegates

  public delegate void TransmittedEventHandler(object sender,
    TransmittedEventArgs e);

  #endregion
}
