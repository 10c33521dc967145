#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// Ready state of the device with the subscriber identities and ISDN numbers.
  /// </summary>
  public class WWAN_READY_STATE
  {
    public WWAN_READY_STATE_FLAGS State;
    public string Imsi;
    public string Imei;
    public string[] IsdnList;
  }

  #endregion
}
