#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// SMS configuration; ValiditySeconds applies only when ConfigFlags sets VP_VALID.
  /// </summary>
  public class WWAN_SMS_CONFIG
  {
    public string SmscAddress;
    public WWAN_SMS_CFG_FLAGS ConfigFlags;
    public uint ValiditySeconds;
    public byte EncodedPid;
    public byte EncodedDcs;
  }

  #endregion
}
