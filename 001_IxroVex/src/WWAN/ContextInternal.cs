#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// One provisioned context as native receives it, 204 bytes: ProviderId (4), ActivationState
  /// (4), AccessString (32 UTF-16 units, 64), AuthenticationType (4), UserName (64), Password
  /// (64). ActivationState and AuthenticationType hold raw WWAN_ACTIVATION_STATE and
  /// WWAN_CONTEXT_AUTHENTICATION values.
  /// </summary>
  internal struct ContextInternal
  {
    public uint ProviderId;
    public uint ActivationState;

    [MarshalByValString(32)]
    public string AccessString;
    public uint AuthenticationType;

    [MarshalByValString(32)]
    public string UserName;

    [MarshalByValString(32)]
    public string Password;
  }

  #endregion
}
