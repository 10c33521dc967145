#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// A PIN action; Pin and NewPin are used as PinAction requires.
  /// </summary>
  public class WWAN_SET_PIN
  {
    public WWAN_PIN_ACTION PinAction;
    public WWAN_PIN_TYPE PinType;
    public string Pin;
    public string NewPin;
  }

  #endregion
}
