#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// The network providers currently available.
  /// </summary>
  public class WWAN_PROVIDER_LIST
  {
    public WWAN_PROVIDER[] Providers;
  }

  #endregion
}
