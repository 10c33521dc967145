#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// The WWAN_PROVIDER_STATE_PREFERRED flag indicates that the provider was acquired from the network operator provider list.
  /// </summary>
  public enum WWAN_PROVIDER_STATE : uint
  {
    /// <summary>
    /// This is a plain numbered list, not a set of flags, so Preferred (3) is a single value, not a
    /// bit that can be combined with others.
    /// </summary>
    WwanProviderStateUnknown    = 0,
    WwanProviderStateForbidden  = 1,
    WwanProviderStateAvailable  = 2,
    WwanProviderStatePreferred  = 3,
    WwanProviderStateCurrent    = 4,
    WwanProviderStateMax        = 5
  }

  #endregion
}
