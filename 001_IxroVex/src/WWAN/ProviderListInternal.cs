/*
 * Header of three uint fields giving a provider count and a list's size and offset.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct ProviderListInternal		
  {
    public uint ProviderCount;
    public uint ProviderListSize;
    public uint ProviderListOffset;
  }

  #endregion
}
