/*
 * SMS configuration bit flags, one per bit, so several can be combined with OR.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  [Flags]
  public enum WWAN_SMS_CFG_FLAGS : uint
  {
    TPRD		       = 0x00000001,
    TPRP		       = 0x00000002,
    TPSRR		       = 0x00000004,
    VP_VALID		   = 0x00000008
  }

  #endregion
}
