/*
 * PIN request: uint action and type codes, then current and new PIN strings, each tagged
 * MarshalByValString(32).
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct SetPinInternal
  {
    public uint PinAction;
    public uint PinType;

    [MarshalByValString(32)]
    public string Pin;

    [MarshalByValString(32)]
    public string NewPin;
  }

  #endregion
}
