#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// Registration mode and state, with the provider registered to.
  /// </summary>
  public class WWAN_REGISTRATION
  {
    public WWAN_REGISTER_MODE RegisterMode;
    public WWAN_REGISTER_STATE RegisterState;
    public WWAN_PROVIDER Provider;
  }

  #endregion
}
