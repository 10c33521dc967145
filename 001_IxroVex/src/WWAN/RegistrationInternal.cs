/*
 * Registration layout with uint mode and state, and a Provider member of type RegProviderInternal
 * tagged MarshalByValStruct.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct RegistrationInternal
  {
    public uint RegisterMode;
    public uint RegisterState;

    [MarshalByValStruct]
    public RegProviderInternal Provider;
  }

  #endregion
}
