/*
 * PIN status held as five raw uint fields, with type and format stored as numbers rather than enum
 * values.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct PinStateInternal
  {
    public uint PinType;
    public uint PinFormat;
    public uint PinLengthMin;
    public uint PinLengthMax;
    public uint AttemptsRemaining;
  }

  #endregion
}
