/*
 * Plain data for one network provider: its numeric id, its state and its display name.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// One network provider.
  /// </summary>
  public class WWAN_PROVIDER
  {
    public uint ProviderId;
    public WWAN_PROVIDER_STATE State;
    public string Name;
  }

  #endregion
}
