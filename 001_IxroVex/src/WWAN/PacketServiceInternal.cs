/*
 * Attach state and data class stored as raw uint values rather than enums.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct PacketServiceInternal
  {
    public uint AttachState;
    public uint DataClass;
  }

  #endregion
}
