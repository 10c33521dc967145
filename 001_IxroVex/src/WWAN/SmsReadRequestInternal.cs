/*
 * Read request: a WWAN_SMS_LOCATION tagged MarshalByValStruct, followed by a uint RequestDcs code.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct SmsReadRequestInternal
  {
    [MarshalByValStruct]
    public WWAN_SMS_LOCATION Location;
    public uint RequestDcs;
  }

  #endregion
}
