/*
 * Carries the WWAN device's fixed capabilities, which WirelessWAN.GetDeviceCaps fills into an
 * instance the caller creates. The example prints the manufacturer, model, firmware, cellular
 * class and data class from it.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// Static capabilities of the WWAN device, filled by WirelessWAN.GetDeviceCaps.
  /// </summary>
  public class WWAN_DEVICE_CAPS
  {
    public WWAN_DEVICE_TYPE WwanDeviceType;
    public WWAN_CELLULAR_CLASS WwanCellularClass;
    public WWAN_VOICE_CLASS WwanVoiceClass;
    public WWAN_SIM_CLASS WwanSimClass;
    public WWAN_DATA_CLASS WwanDataClass;
    public string Manufacturer;
    public string Model;
    public string FirmwareInfo;
    public uint MaxActivatedContexts;
  }

  #endregion
}
