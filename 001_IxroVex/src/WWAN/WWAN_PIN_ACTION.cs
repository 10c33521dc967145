/*
 * Actions a PIN request can name, as uint codes 1 to 5; zero is Unknown and 6 is Max.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_PIN_ACTION : uint
  {
    WwanPinActionUnknown = 0,
    WwanPinActionSend = 1,
    WwanPinActionEnable = 2,
    WwanPinActionDisable = 3,
    WwanPinActionChange = 4,
    WwanPinActionCancel = 5,
    WwanPinActionMax	= 6
  }

  #endregion
}
