/*
 * Device capabilities laid out as five uint class codes, three strings each tagged
 * MarshalByValString(32), then a uint for the maximum of activated contexts and two reserved uint
 * fields.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  internal struct DeviceCapsInternal
  {
    public uint     WwanDeviceType;
    public uint     WwanCellularClass;
    public uint     WwanVoiceClass;
    public uint     WwanSimClass;
    public uint     WwanDataClass;

    [MarshalByValString(32)]
    public string   Manufacturer;

    [MarshalByValString(32)]
    public string Model;

    [MarshalByValString(32)]
    public string FirmwareInfo;

    public uint     MaxActivatedContexts;
    public uint     reserved1;
    public uint     reserved2;
  }

  #endregion
}
