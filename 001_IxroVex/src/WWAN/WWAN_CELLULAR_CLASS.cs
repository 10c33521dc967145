/*
 * Cellular technology class as uint codes: Unknown, GSM, CDMA, and Max one past the last.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_CELLULAR_CLASS : uint
  {
    WwanCellularClassUnknown      = 0,
    WwanCellularClassGsm          = 1,
    WwanCellularClassCdma         = 2,
    WwanCellularClassMax          = 3
  }

  #endregion
}
