/*
 * Header of three uint fields: an item count plus the size and offset of a list.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct ContextListInternal
  {
    public uint ContextCount;
    public uint ContextListSize;
    public uint ContextListOffset;
  }

  #endregion
}
