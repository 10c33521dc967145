/*
 * SMS configuration: an address string tagged MarshalByValString(32), two uint fields, then two
 * single-byte fields, EncodedPid and EncodedDcs.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct SmsConfigInternal
  {
    [MarshalByValString(32)]
    public string SmscAddress;
    public uint ConfigFlags;
    public uint ValiditySeconds;
    public byte EncodedPid;
    public byte EncodedDcs;
  }

  #endregion
}
