/*
 * SIM support classes as uint codes: NoSim, SimSupported, Unknown at zero and Max last.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_SIM_CLASS : uint
  {
    WwanSimClassUnknown       = 0,
    WwanSimClassNoSim         = 1,
    WwanSimClassSimSupported  = 2,
    WwanSimClassMax           = 3,

  }

  #endregion
}
