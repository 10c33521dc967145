/*
 * Pairs an int handle field, hWaitForAsyncCompletion, with a uint resultCode.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct RequestParametersInternal
  {
    public int hWaitForAsyncCompletion;
    public uint resultCode;
  }

  #endregion
}
