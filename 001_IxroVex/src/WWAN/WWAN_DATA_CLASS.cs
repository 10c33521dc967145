#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// WWAN_DATA_CLASS entries can be used in a mask (combination) 
  /// for outgoing requests and ANDed for incoming responses.
  /// </summary>
  [Flags]
  public enum WWAN_DATA_CLASS : uint
  {
    /// <summary>
    /// Zero sets no bit, so a mask test never finds UNKNOWN.
    /// </summary>
    UNKNOWN	        = 0x00000000,
    GPRS	          = 0x00000001,
    EGPRS	          = 0x00000002,
    UMTS	          = 0x00000004,
    HSDPA           = 0x00000008,
    ONE_XRTT        = 0x00000010,
    ONE_XEVDO	      = 0x00000020,
    ONE_XEVDV       = 0x00000040,
    THREE_XRTT      = 0x00000080,
    /// <summary>
    /// Covers every bit above the defined classes; a value with any of these bits set is outside
    /// the known set.
    /// </summary>
    INVMASK		      = 0xffffff00,
  }

  #endregion
}
