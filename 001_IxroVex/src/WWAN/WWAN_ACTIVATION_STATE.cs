/*
 * Context activation states as uint codes; Max, equal to 3, follows the last real state.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_ACTIVATION_STATE : uint
  {
    WwanActivationStateUnknown        = 0,
    WwanActivationStateActivated      = 1,
    WwanActivationStateDeactivated    = 2,
    WwanActivationStateMax            = 3
  }

  #endregion
}
