/*
 * Declares the handler signature for events that carry a TriggerEvent object.
 */
#region Namespaces


#endregion

namespace IxroVex.Trigger
{
  #region Delegates

  public delegate void TriggerEventHandler(object sender, TriggerEvent e);

  #endregion
}
