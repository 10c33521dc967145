/*
 * Message priority levels, from Normal at zero up to Emergency at three.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_SMS_PRIORITY
  {
    WwanSmsPriorityNormal = 0,
    WwanSmsPriorityInteractive = 1,
    WwanSmsPriorityUrgent = 2,
    WwanSmsPriorityEmergency = 3
  }

  #endregion
}
