/*
 * Registration modes as uint codes from 1 to 5, including automatic, manual, deregister and radio
 * off; zero is Unknown, six is Max.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_REGISTER_MODE : uint
  {
    WwanRegisterModeUnknown = 0,
    WwanRegisterModeReregister = 1,
    WwanRegisterModeAutomatic = 2,
    WwanRegisterModeManual = 3,
    WwanRegisterModeDeregister = 4,
    WwanRegisterModeRadioOff = 5,
    WwanRegisterModeMax = 6
  }

  #endregion
}
