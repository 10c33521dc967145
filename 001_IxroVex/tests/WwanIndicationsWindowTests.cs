/*
 * Drives WwanIndicationsWindow.Dispatch directly, with marshalled bytes in unmanaged memory and no
 * message loop. Each test records which IndicationsListener method a message number reaches and
 * what Dispatch decoded for it.
 */
using System;
using System.Runtime.InteropServices;
using IxroVex.Runtime.InteropServices;
using IxroVex.WWAN;
using Xunit;

public class WwanIndicationsWindowTests
{
  /// <summary>
  /// Records the single listener call each test expects; a second call fails in Record.
  /// </summary>
  class Recorder : IndicationsListener
  {
    public string Called;
    public object Value;

    public void OnReadyState(WWAN_READY_STATE ReadyState) { Record("OnReadyState", ReadyState); }
    public void OnSignalState(WWAN_SIGNAL_STATE SignalState) { Record("OnSignalState", SignalState); }
    public void OnPinState(WWAN_PIN_STATE PinState) { Record("OnPinState", PinState); }
    public void OnRegisterState(WWAN_REGISTRATION Registration) { Record("OnRegisterState", Registration); }
    public void OnPacketService(WWAN_PACKET_SERVICE PacketService) { Record("OnPacketService", PacketService); }
    public void OnNewSmsMessage(WWAN_SMS_LOCATION SmsLocation) { Record("OnNewSmsMessage", SmsLocation); }
    public void OnStatusWanLineUp() { Record("OnStatusWanLineUp", null); }
    public void OnStatusWanLineDown() { Record("OnStatusWanLineDown", null); }
    public void OnStatusClosingIndicated() { Record("OnStatusClosingIndicated", null); }

    void Record(string called, object value)
    {
      Assert.Null(Called);
      Called = called;
      Value = value;
    }
  }

  // Hands the window a message whose lParam points at bytes in unmanaged memory.
  static bool Send(WwanIndicationsWindow window, int msg, byte[] bytes)
  {
    IntPtr memory = Marshal.AllocHGlobal(bytes.Length);
    try
    {
      Marshal.Copy(bytes, 0, memory, bytes.Length);
      // Dispatch reads the bytes before it returns, so the memory can be freed right after.
      return window.Dispatch(msg, memory);
    }
    finally
    {
      Marshal.FreeHGlobal(memory);
    }
  }

  [Fact]
  public void RegistrationMessageReachesTheListenerDecoded()
  {
    var recorder = new Recorder();
    var window = WwanIndicationsWindow.CreateWindow(recorder);
    // CreateWindow already made the handle, so it is non-zero before any message arrives.
    Assert.NotEqual(IntPtr.Zero, window.GetWindowHandle());
    // The internal layout holds mode and state as raw numbers, and Dispatch casts them to the
    // public enums.
    var registration = new RegistrationInternal { RegisterMode = 1, RegisterState = 3 };
    registration.Provider.ProviderId = 26201;
    registration.Provider.Name = "Net";

    Assert.True(Send(window, WwanIndicationsWindow.WM_WWAN_REGISTER_STATE, Marshalling.StructToByte(registration)));
    // Dispose is called here so the assertion at the end can check that it destroyed the handle.
    window.Dispose();

    Assert.Equal("OnRegisterState", recorder.Called);
    var received = (WWAN_REGISTRATION)recorder.Value;
    // 3 is compared only as the cast value, not by name.
    Assert.Equal((WWAN_REGISTER_STATE)3, received.RegisterState);
    Assert.Equal(26201u, received.Provider.ProviderId);
    Assert.Equal("Net", received.Provider.Name);
    Assert.False(window.IsHandleCreated);
  }

  [Theory]
  [InlineData(WwanIndicationsWindow.WM_WWAN_READY_STATE, "OnReadyState")]
  [InlineData(WwanIndicationsWindow.WM_WWAN_SIGNAL_STATE, "OnSignalState")]
  [InlineData(WwanIndicationsWindow.WM_WWAN_PIN_STATE, "OnPinState")]
  [InlineData(WwanIndicationsWindow.WM_WWAN_PACKET_SERVICE, "OnPacketService")]
  [InlineData(WwanIndicationsWindow.WM_WWAN_NEW_SMS_MESSAGE, "OnNewSmsMessage")]
  [InlineData(WwanIndicationsWindow.WM_WWAN_WAN_LINE_UP, "OnStatusWanLineUp")]
  [InlineData(WwanIndicationsWindow.WM_WWAN_WAN_LINE_DOWN, "OnStatusWanLineDown")]
  [InlineData(WwanIndicationsWindow.WM_WWAN_CLOSING_INDICATED, "OnStatusClosingIndicated")]
  [InlineData(WwanIndicationsWindow.WM_USER, null)]
  public void EachMessageReachesItsOwnListenerMethod(int msg, string called)
  {
    var recorder = new Recorder();
    var window = WwanIndicationsWindow.CreateWindow(recorder);
    // Every value is 2: as a short, a uint or the first UTF-16 unit of a string.
    byte[] bytes = new byte[256];
    for (int i = 0; i < bytes.Length; i += 4)
      bytes[i] = 2;

    // The window is disposed right after the send, so a handle is created and destroyed in every
    // case.
    bool handled = Send(window, msg, bytes);
    window.Dispose();

    // WM_USER itself is not an indication, so Dispatch returns false and no listener method runs.
    Assert.Equal(called != null, handled);
    Assert.Equal(called, recorder.Called);
    // All four uints start on 4-byte boundaries, so each one reads 2.
    if (recorder.Value is WWAN_SIGNAL_STATE signal)
      Assert.Equal(new uint[] { 2, 2, 2, 2 }, new[] { signal.Rssi, signal.ErrorRate, signal.RssiInterval, signal.RssiThreshold });
    // MailboxIndex at offset 0 reads 2, while MessageIndex at offset 2 falls on a zero byte and
    // reads 0.
    if (recorder.Value is WWAN_SMS_LOCATION location)
      Assert.Equal(new short[] { 2, 0 }, new[] { location.MailboxIndex, location.MessageIndex });
    if (recorder.Value is WWAN_PIN_STATE pin)
      Assert.Equal(2u, pin.AttemptsRemaining);
    // The UTF-16 unit after the first is zero, so the string ends after one character.
    if (recorder.Value is WWAN_READY_STATE ready)
      Assert.Equal("\u0002", ready.Imsi);
    // DataClass is copied as a raw uint, so it reads 2 unchanged.
    if (recorder.Value is WWAN_PACKET_SERVICE packet)
      Assert.Equal(2u, packet.DataClass);
  }
}
