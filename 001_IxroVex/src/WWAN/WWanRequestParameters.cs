#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// Parameters of one request: an optional wait handle for asynchronous completion, and the
  /// device-level result code filled in when the request was carried out.
  /// </summary>
  public class WWanRequestParameters
  {
    public IntPtr hWaitForAsyncCompletion;
    public WwanResult resultCode;
  }

  #endregion
}
