/*
 * Provider entry: a uint identifier and state, then a name tagged MarshalByValString(32).
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct RegProviderInternal
  {
    public uint ProviderId;
    public uint State;

    [MarshalByValString(32)]
    public string Name;			//  ANSI name (ascii '\0')
  }

  #endregion
}
