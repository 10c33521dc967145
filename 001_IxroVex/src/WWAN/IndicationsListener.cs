/*
 * Callbacks an implementer supplies to receive WWAN indications: six carry a state value or
 * structure, and three take no arguments and signal the WAN line going up, going down and closing.
 */
#region Namespaces

using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public interface IndicationsListener
  {
    void OnReadyState(WWAN_READY_STATE ReadyState);
    void OnSignalState(WWAN_SIGNAL_STATE SignalState);
    void OnPinState(WWAN_PIN_STATE PinState);
    void OnRegisterState(WWAN_REGISTRATION Registration);
    void OnPacketService(WWAN_PACKET_SERVICE PacketService);
    void OnNewSmsMessage(WWAN_SMS_LOCATION SmsLocation);
    void OnStatusWanLineUp();
    void OnStatusWanLineDown();
    void OnStatusClosingIndicated();
  }

  #endregion
}
