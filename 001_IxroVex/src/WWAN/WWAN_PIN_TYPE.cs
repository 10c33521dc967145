/*
 * Kinds of PIN or password as uint codes; None (1) is distinct from Unknown (0), and Max, 9, sits
 * one past DevicePassword.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_PIN_TYPE : uint
  {
    WwanPinTypeUnknown          = 0,
    WwanPinTypeNone             = 1,
    WwanPinTypeSubsidyLock      = 2,
    WwanPinTypePin              = 3,
    WwanPinTypePuk              = 4,
    WwanPinTypePin2             = 5,
    WwanPinTypePuk2             = 6,
    WwanPinTypeNetworkPassword  = 7,
    WwanPinTypeDevicePassword   = 8,
    WwanPinTypeMax              = 9
  }

  #endregion
}
