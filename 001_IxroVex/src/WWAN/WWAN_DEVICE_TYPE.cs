/*
 * Device kinds as uint codes: Unknown at zero, Local, Remote, and Max one past the last.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_DEVICE_TYPE : uint
  {
    WwanDeviceTypeUnknown             = 0,
    WwanDeviceTypeLocal               = 1,
    WwanDeviceTypeRemote              = 2,
    WwanDeviceTypeMax	                = 3
  }

  #endregion
}
