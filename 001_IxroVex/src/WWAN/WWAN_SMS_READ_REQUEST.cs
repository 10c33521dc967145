#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// Where to read a message from, and the DCS to convert it to.
  /// </summary>
  public class WWAN_SMS_READ_REQUEST
  {
    public WWAN_SMS_LOCATION Location;
    public WWAN_SMS_DCS RequestDcs;
  }

  #endregion
}
