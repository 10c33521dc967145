#region Namespaces

using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// Window whose handle the native SDK posts indications to. Each IndicationsListener method has
  /// one message number; lParam points at the indication's struct in the Marshalling layout
  /// (ReadyStateInternal, WWAN_SIGNAL_STATE, PinStateInternal, RegistrationInternal,
  /// PacketServiceInternal, WWAN_SMS_LOCATION), which is decoded into the public type before the
  /// listener is called. The three status messages carry no data. It is a hidden Control rather
  /// than a bare NativeWindow because Mono cannot destroy a bare NativeWindow's handle (its X11
  /// backend takes every window as a control's); Dispose destroys the handle.
  /// </summary>
  internal class WwanIndicationsWindow : Control
  {
    #region Public Constants

    internal const int WM_USER = 0x0400;
    internal const int WM_WWAN_READY_STATE = WM_USER + 1;
    internal const int WM_WWAN_SIGNAL_STATE = WM_USER + 2;
    internal const int WM_WWAN_PIN_STATE = WM_USER + 3;
    internal const int WM_WWAN_REGISTER_STATE = WM_USER + 4;
    internal const int WM_WWAN_PACKET_SERVICE = WM_USER + 5;
    internal const int WM_WWAN_NEW_SMS_MESSAGE = WM_USER + 6;
    internal const int WM_WWAN_WAN_LINE_UP = WM_USER + 7;
    internal const int WM_WWAN_WAN_LINE_DOWN = WM_USER + 8;
    internal const int WM_WWAN_CLOSING_INDICATED = WM_USER + 9;

    #endregion

    private IndicationsListener listener;

    private WwanIndicationsWindow(IndicationsListener listener)
    {
      this.listener = listener;
    }

    /// <summary>
    /// Creates the window, with its handle, that passes indications to listener.
    /// </summary>
    public static WwanIndicationsWindow CreateWindow(IndicationsListener listener)
    {
      WwanIndicationsWindow window = new WwanIndicationsWindow(listener);
      window.CreateHandle();
      return window;
    }

    public IntPtr GetWindowHandle()
    {
      return Handle;
    }

    protected override void WndProc(ref Message m)
    {
      if (!Dispatch(m.Msg, m.LParam))
        base.WndProc(ref m);
    }

    /// <summary>
    /// Passes one indication message to the listener; returns false for any other message.
    /// </summary>
    internal bool Dispatch(int msg, IntPtr lParam)
    {
      switch (msg)
      {
        case WM_WWAN_READY_STATE:
          ReadyStateInternal readyStateInternal = (ReadyStateInternal)Read(lParam, typeof(ReadyStateInternal));
          // The ISDN numbers are not part of the indication, so IsdnList stays null.
          WWAN_READY_STATE readyState = new WWAN_READY_STATE();
          readyState.State = (WWAN_READY_STATE_FLAGS)readyStateInternal.State;
          readyState.Imsi = readyStateInternal.Imsi;
          readyState.Imei = readyStateInternal.Imei;
          listener.OnReadyState(readyState);
          return true;
        case WM_WWAN_SIGNAL_STATE:
          listener.OnSignalState((WWAN_SIGNAL_STATE)Read(lParam, typeof(WWAN_SIGNAL_STATE)));
          return true;
        case WM_WWAN_PIN_STATE:
          PinStateInternal pinStateInternal = (PinStateInternal)Read(lParam, typeof(PinStateInternal));
          WWAN_PIN_STATE pinState = new WWAN_PIN_STATE();
          pinState.PinType = (WWAN_PIN_TYPE)pinStateInternal.PinType;
          pinState.PinFormat = (WWAN_PIN_FORMAT)pinStateInternal.PinFormat;
          pinState.PinLengthMin = pinStateInternal.PinLengthMin;
          pinState.PinLengthMax = pinStateInternal.PinLengthMax;
          pinState.AttemptsRemaining = pinStateInternal.AttemptsRemaining;
          listener.OnPinState(pinState);
          return true;
        case WM_WWAN_REGISTER_STATE:
          RegistrationInternal registrationInternal = (RegistrationInternal)Read(lParam, typeof(RegistrationInternal));
          WWAN_REGISTRATION registration = new WWAN_REGISTRATION();
          registration.RegisterMode = (WWAN_REGISTER_MODE)registrationInternal.RegisterMode;
          registration.RegisterState = (WWAN_REGISTER_STATE)registrationInternal.RegisterState;
          registration.Provider = new WWAN_PROVIDER();
          registration.Provider.ProviderId = registrationInternal.Provider.ProviderId;
          registration.Provider.State = (WWAN_PROVIDER_STATE)registrationInternal.Provider.State;
          registration.Provider.Name = registrationInternal.Provider.Name;
          listener.OnRegisterState(registration);
          return true;
        case WM_WWAN_PACKET_SERVICE:
          PacketServiceInternal packetServiceInternal = (PacketServiceInternal)Read(lParam, typeof(PacketServiceInternal));
          WWAN_PACKET_SERVICE packetService = new WWAN_PACKET_SERVICE();
          packetService.AttachState = (WWAN_ATTACH_STATE)packetServiceInternal.AttachState;
          packetService.DataClass = packetServiceInternal.DataClass;
          listener.OnPacketService(packetService);
          return true;
        case WM_WWAN_NEW_SMS_MESSAGE:
          listener.OnNewSmsMessage((WWAN_SMS_LOCATION)Read(lParam, typeof(WWAN_SMS_LOCATION)));
          return true;
        case WM_WWAN_WAN_LINE_UP:
          listener.OnStatusWanLineUp();
          return true;
        case WM_WWAN_WAN_LINE_DOWN:
          listener.OnStatusWanLineDown();
          return true;
        case WM_WWAN_CLOSING_INDICATED:
          listener.OnStatusClosingIndicated();
          return true;
      }
      return false;
    }

    /// <summary>
    /// Copies the marshalled size of type from unmanaged memory and decodes it.
    /// </summary>
    private static object Read(IntPtr lParam, Type type)
    {
      byte[] bytes = new byte[Marshalling.Sizeof(Activator.CreateInstance(type))];
      Marshal.Copy(lParam, bytes, 0, bytes.Length);
      return Marshalling.ByteToStruct(bytes, type);
    }
  }

  #endregion
}
