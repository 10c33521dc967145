/*
 * Holds one provisioned packet data context in managed form, field for field like ContextInternal,
 * which keeps the enums as raw uint values.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// One provisioned packet data context.
  /// </summary>
  public class WWAN_CONTEXT
  {
    public uint ProviderId;
    public WWAN_ACTIVATION_STATE ActivationState;
    public string AccessString;
    public WWAN_CONTEXT_AUTHENTICATION AuthenticationType;
    public string UserName;
    public string Password;
  }

  #endregion
}
