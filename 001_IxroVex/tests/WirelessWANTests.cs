/*
 * Exercises WirelessWAN end to end. Most calls take a WWanRequestParameters, return a
 * WwanRequestStatus for the call itself, and write the device's WwanResult into parms.resultCode.
 * A failed request can therefore still have a Success status. Get calls fill the caller's objects
 * only when the status is Success, and null arguments throw before anything else happens.
 */
using System;
using System.Text;
using IxroVex.WWAN;
using Xunit;

// Runs WirelessWAN against the modem stand-in (stubs/PtxPinvokeSdk). The stand-in's state is
// process-wide, so every test starts a fresh session and ends it; xunit runs one class's tests
// one after another.
public class WirelessWANTests : IDisposable
{
  /// <summary>
  /// This is shared by every request in one test; Ok resets its resultCode after each check.
  /// </summary>
  readonly WWanRequestParameters parms = new WWanRequestParameters();

  public WirelessWANTests()
  {
    Assert.Equal(WwanRequestStatus.Success, WirelessWAN.Initialize());
  }

  public void Dispose()
  {
    // The status is not checked, because some tests have already shut down and would get
    // NotInitialized here.
    WirelessWAN.Shutdown();
  }

  // Asserts the status and the result code the stand-in wrote back.
  void Ok(WwanRequestStatus status, WwanResult result = WwanResult.Success)
  {
    Assert.Equal(WwanRequestStatus.Success, status);
    Assert.Equal(result, parms.resultCode);
    // Max marks the code as unwritten, so the next Ok fails if a call leaves resultCode untouched.
    parms.resultCode = WwanResult.Max;
  }

  static WWAN_SET_PIN Pin(WWAN_PIN_ACTION action, string pin, string newPin = null)
  {
    // Every PIN here is the plain PIN type; newPin is only given for a change.
    return new WWAN_SET_PIN { PinAction = action, PinType = WWAN_PIN_TYPE.WwanPinTypePin, Pin = pin, NewPin = newPin };
  }

  WWAN_PIN_STATE PinState()
  {
    var state = new WWAN_PIN_STATE();
    // The read goes through Ok, so a failed read fails the test instead of returning default
    // values.
    Ok(WirelessWAN.GetPinState(parms, state));
    return state;
  }

  [Fact]
  public void SessionKeepsAccessFlagsUntilShutdown()
  {
    // Access flags are a session setting with no request parameters; once the session ends,
    // reading them and a second Shutdown both report NotInitialized.
    AccessFlags flags = 0;
    Assert.Equal(WwanRequestStatus.Success, WirelessWAN.SetCurrentAccessFlags(AccessFlags.EnableSetPin | AccessFlags.EnableSetProvisionedContexts));
    Assert.Equal(WwanRequestStatus.Success, WirelessWAN.GetCurrentAccessFlags(ref flags));
    Assert.Equal(AccessFlags.EnableSetPin | AccessFlags.EnableSetProvisionedContexts, flags);

    Assert.Equal(WwanRequestStatus.Success, WirelessWAN.Shutdown());
    Assert.Equal(WwanRequestStatus.NotInitialized, WirelessWAN.GetCurrentAccessFlags(ref flags));
    Assert.Equal(WwanRequestStatus.NotInitialized, WirelessWAN.Shutdown());
  }

  [Fact]
  public void CapabilitiesReadyStateAndSimIdAreDecoded()
  {
    var caps = new WWAN_DEVICE_CAPS();
    // GetDeviceCaps takes no request parameters, so there is no result code to check.
    Assert.Equal(WwanRequestStatus.Success, WirelessWAN.GetDeviceCaps(caps));
    Assert.Equal(WWAN_CELLULAR_CLASS.WwanCellularClassGsm, caps.WwanCellularClass);
    Assert.Equal(WWAN_DATA_CLASS.GPRS | WWAN_DATA_CLASS.EGPRS | WWAN_DATA_CLASS.UMTS | WWAN_DATA_CLASS.HSDPA, caps.WwanDataClass);
    Assert.Equal("WWAN modem stand-in", caps.Model);
    Assert.Equal(1u, caps.MaxActivatedContexts);

    var ready = new WWAN_READY_STATE();
    Ok(WirelessWAN.GetReadyState(parms, ready));
    Assert.Equal(WWAN_READY_STATE_FLAGS.SMSSTORE | WWAN_READY_STATE_FLAGS.INITIALIZED, ready.State);
    Assert.Equal("001010123456789", ready.Imsi);
    Assert.Equal("490154203237518", ready.Imei);
    // GetReadyState fills IsdnList, unlike the ready-state indication.
    Assert.Equal(new[] { "+15550101", "+15550102" }, ready.IsdnList);

    // id starts out non-null because GetSIMID throws for a null ref string, as NullArgumentsThrow
    // shows.
    string id = "";
    Ok(WirelessWAN.GetSIMID(parms, ref id));
    Assert.Equal("8901010123456789012", id);
  }

  [Fact]
  public void PinIsDisabledEnabledChangedAndEntered()
  {
    var state = PinState();
    Assert.Equal(WWAN_PIN_TYPE.WwanPinTypePin, state.PinType);
    Assert.Equal(WWAN_PIN_FORMAT.WwanPinFormatNumeric, state.PinFormat);
    // A fresh session has three PIN attempts left.
    Assert.Equal(3u, state.AttemptsRemaining);

    // PinType shows which PIN is still required: None after a disable or after the new PIN is
    // sent, and Pin again after an enable.
    Ok(WirelessWAN.SetPin(parms, Pin(WWAN_PIN_ACTION.WwanPinActionDisable, "1234")));
    Assert.Equal(WWAN_PIN_TYPE.WwanPinTypeNone, PinState().PinType);
    Ok(WirelessWAN.SetPin(parms, Pin(WWAN_PIN_ACTION.WwanPinActionEnable, "1234")));
    Assert.Equal(WWAN_PIN_TYPE.WwanPinTypePin, PinState().PinType);
    // The change uses the old PIN, and from then on only the new one unlocks.
    Ok(WirelessWAN.SetPin(parms, Pin(WWAN_PIN_ACTION.WwanPinActionChange, "1234", "5678")));
    Ok(WirelessWAN.SetPin(parms, Pin(WWAN_PIN_ACTION.WwanPinActionSend, "5678")));
    Assert.Equal(WWAN_PIN_TYPE.WwanPinTypeNone, PinState().PinType);
  }

  [Fact]
  public void WrongPinCostsAnAttempt()
  {
    // The status is still Success; the wrong PIN shows only as WrongPassword in resultCode, and it
    // drops the attempts from 3 to 2.
    Ok(WirelessWAN.SetPin(parms, Pin(WWAN_PIN_ACTION.WwanPinActionSend, "0000")), WwanResult.WrongPassword);

    var state = PinState();
    Assert.Equal(WWAN_PIN_TYPE.WwanPinTypePin, state.PinType);
    Assert.Equal(2u, state.AttemptsRemaining);
  }

  [Fact]
  public void RegistrationOnAListedNetworkAttachesPacketService()
  {
    var networks = new WWAN_PROVIDER_LIST();
    Ok(WirelessWAN.GetAvailableNetworks(parms, networks));
    // Three providers come back, and index 1 is the one registered to below.
    Assert.Equal(3, networks.Providers.Length);
    Assert.Equal("Roaming Net", networks.Providers[1].Name);
    Assert.Equal(WWAN_PROVIDER_STATE.WwanProviderStateAvailable, networks.Providers[1].State);

    var packet = new WWAN_PACKET_SERVICE();
    Ok(WirelessWAN.GetPacketService(parms, packet));
    // Before registration the packet service is detached.
    Assert.Equal(WWAN_ATTACH_STATE.WwanAttachStateDetached, packet.AttachState);

    // Manual registration needs only the provider id; its name and state come back from
    // GetRegisterState.
    var set = new WWAN_REGISTRATION { RegisterMode = WWAN_REGISTER_MODE.WwanRegisterModeManual, Provider = new WWAN_PROVIDER { ProviderId = networks.Providers[1].ProviderId } };
    Ok(WirelessWAN.SetRegisterState(parms, set));
    var registration = new WWAN_REGISTRATION();
    Ok(WirelessWAN.GetRegisterState(parms, registration));
    Assert.Equal(WWAN_REGISTER_MODE.WwanRegisterModeManual, registration.RegisterMode);
    // Registering on that provider reports roaming, and the provider's state becomes current.
    Assert.Equal(WWAN_REGISTER_STATE.WwanRegisterStateRoaming, registration.RegisterState);
    Assert.Equal(networks.Providers[1].ProviderId, registration.Provider.ProviderId);
    Assert.Equal("Roaming Net", registration.Provider.Name);
    Assert.Equal(WWAN_PROVIDER_STATE.WwanProviderStateCurrent, registration.Provider.State);

    // Registration attaches the packet service. Only the HSDPA bit of DataClass is checked, so
    // other bits may also be set.
    Ok(WirelessWAN.GetPacketService(parms, packet));
    Assert.Equal(WWAN_ATTACH_STATE.WwanAttachStateAttached, packet.AttachState);
    Assert.Equal((uint)WWAN_DATA_CLASS.HSDPA, packet.DataClass & (uint)WWAN_DATA_CLASS.HSDPA);

    // Only the interval and threshold are given; Rssi and ErrorRate stay zero.
    Ok(WirelessWAN.SetSignalSuggestion(parms, new WWAN_SIGNAL_STATE { RssiInterval = 5, RssiThreshold = 2 }));
    var context = new WWAN_CONTEXT { ProviderId = registration.Provider.ProviderId, AccessString = "internet", UserName = "user", Password = "secret" };
    // Sending the same context twice checks that a list of more than one element is accepted.
    Ok(WirelessWAN.SetProvisionedContexts(parms, new WWAN_CONTEXT_LIST { ContextList = new[] { context, context } }));
  }

  [Fact]
  public void StoredSmsIsReadBackAndDeleted()
  {
    // With the STORE flag, the message is kept at this location (mailbox 1, slot 3), so it can be
    // read back and deleted.
    var location = new WWAN_SMS_LOCATION { MailboxIndex = 1, MessageIndex = 3 };
    var send = new WWAN_SMS_SEND_REQUEST
    {
      Location = location, Priority = WWAN_SMS_PRIORITY.WwanSmsPriorityUrgent, SendDcs = WWAN_SMS_DCS.ASCII_8BIT,
      Address = "+15550123", SendFlags = WWAN_SMS_SEND_FLAGS.STORE, MessageData = Encoding.ASCII.GetBytes("Position 48.1N 11.5E")
    };
    Ok(WirelessWAN.SendSms(parms, send));

    var caps = new WWAN_SMS_CAPS();
    // Like GetDeviceCaps, GetSmsCaps returns only a status; mailbox 1 now counts the one stored
    // message.
    Assert.Equal(WwanRequestStatus.Success, WirelessWAN.GetSmsCaps(caps));
    Assert.Equal(2, caps.MailBoxes.Length);
    Assert.Equal(1u, caps.MailBoxes[1].CurrentMessages);
    Assert.Equal(WWAN_SMS_MAILBOX.MODEM | WWAN_SMS_MAILBOX.WRITABLE, caps.MailBoxes[1].MailboxCaps);

    var read = new WWAN_SMS_READ_REQUEST { Location = location, RequestDcs = WWAN_SMS_DCS.ASCII_8BIT };
    var message = new WWAN_SMS_READ_RESULT();
    Ok(WirelessWAN.ReadSms(parms, read, message));
    Assert.Equal(location, message.Location);
    Assert.Equal(WWAN_SMS_DCS.ASCII_8BIT, message.ReadDcs);
    Assert.Equal("+15550123", message.Address);
    Assert.Equal(WWAN_SMS_PRIORITY.WwanSmsPriorityUrgent, message.Priority);
    // The bytes come back unchanged because the same DCS was asked for on read as was used on
    // send.
    Assert.Equal(send.MessageData, message.MessageData);

    Ok(WirelessWAN.DeleteSms(parms, location));
    // Once the message is deleted, reading or deleting the slot again still returns Success as the
    // status but InvalidMessageIndex as the result code.
    Ok(WirelessWAN.ReadSms(parms, read, message), WwanResult.InvalidMessageIndex);
    Ok(WirelessWAN.DeleteSms(parms, location), WwanResult.InvalidMessageIndex);
  }

  [Fact]
  public void SmsConfigurationIsSetAndReadBack()
  {
    // VP_VALID makes ValiditySeconds apply, here 86400 seconds, one day; the two encoded bytes
    // must come back unchanged.
    var set = new WWAN_SMS_CONFIG { SmscAddress = "+15550199", ConfigFlags = WWAN_SMS_CFG_FLAGS.VP_VALID, ValiditySeconds = 86400, EncodedPid = 0x41, EncodedDcs = 0xF4 };
    Ok(WirelessWAN.SetSmsConfiguration(parms, set));

    var config = new WWAN_SMS_CONFIG();
    Ok(WirelessWAN.GetSmsConfiguration(parms, config));
    Assert.Equal("+15550199", config.SmscAddress);
    Assert.Equal(WWAN_SMS_CFG_FLAGS.VP_VALID, config.ConfigFlags);
    Assert.Equal(86400u, config.ValiditySeconds);
    Assert.Equal(0x41, config.EncodedPid);
    Assert.Equal(0xF4, config.EncodedDcs);
  }

  [Fact]
  public void NullArgumentsThrow()
  {
    // id is null to reach the ref-string check, while someId is non-null so that only the null
    // parms is at fault in its call.
    string id = null, someId = "";
    // Each call has exactly one null argument, so every entry checks a single argument check.
    var calls = new Action[]
    {
      () => WirelessWAN.GetDeviceCaps(null),
      () => WirelessWAN.GetReadyState(null, new WWAN_READY_STATE()),
      () => WirelessWAN.GetReadyState(parms, null),
      () => WirelessWAN.GetPinState(null, new WWAN_PIN_STATE()),
      () => WirelessWAN.GetPinState(parms, null),
      () => WirelessWAN.SetPin(null, new WWAN_SET_PIN()),
      () => WirelessWAN.SetPin(parms, null),
      () => WirelessWAN.GetSIMID(null, ref someId),
      () => WirelessWAN.GetSIMID(parms, ref id),
      () => WirelessWAN.GetAvailableNetworks(null, new WWAN_PROVIDER_LIST()),
      () => WirelessWAN.GetAvailableNetworks(parms, null),
      () => WirelessWAN.GetRegisterState(null, new WWAN_REGISTRATION()),
      () => WirelessWAN.GetRegisterState(parms, null),
      () => WirelessWAN.SetRegisterState(null, new WWAN_REGISTRATION()),
      () => WirelessWAN.SetRegisterState(parms, null),
      () => WirelessWAN.GetPacketService(null, new WWAN_PACKET_SERVICE()),
      () => WirelessWAN.GetPacketService(parms, null),
      () => WirelessWAN.SetSignalSuggestion(null, new WWAN_SIGNAL_STATE()),
      () => WirelessWAN.SetSignalSuggestion(parms, null),
      () => WirelessWAN.SetProvisionedContexts(null, new WWAN_CONTEXT_LIST()),
      () => WirelessWAN.SetProvisionedContexts(parms, null),
      () => WirelessWAN.GetSmsCaps(null),
      () => WirelessWAN.ReadSms(null, new WWAN_SMS_READ_REQUEST(), new WWAN_SMS_READ_RESULT()),
      () => WirelessWAN.ReadSms(parms, null, new WWAN_SMS_READ_RESULT()),
      () => WirelessWAN.ReadSms(parms, new WWAN_SMS_READ_REQUEST(), null),
      () => WirelessWAN.DeleteSms(null, new WWAN_SMS_LOCATION()),
      () => WirelessWAN.SendSms(null, new WWAN_SMS_SEND_REQUEST()),
      () => WirelessWAN.SendSms(parms, null),
      () => WirelessWAN.GetSmsConfiguration(null, new WWAN_SMS_CONFIG()),
      () => WirelessWAN.GetSmsConfiguration(parms, null),
      () => WirelessWAN.SetSmsConfiguration(null, new WWAN_SMS_CONFIG()),
      () => WirelessWAN.SetSmsConfiguration(parms, null),
    };
    // Throws also fails if a call returns a status instead of throwing.
    foreach (Action call in calls)
      Assert.Throws<ArgumentNullException>(call);
  }

  [Fact]
  public void FailedStatusLeavesTheCallersObjectsAsTheyWere()
  {
    // Ending the session makes every call return NotInitialized, and Max shows whether any call
    // writes resultCode anyway.
    WirelessWAN.Shutdown();
    parms.resultCode = WwanResult.Max;

    // Each object is preset or left at its default, so any write on failure would show.
    var caps = new WWAN_DEVICE_CAPS { Model = "old" };
    Assert.Equal(WwanRequestStatus.NotInitialized, WirelessWAN.GetDeviceCaps(caps));
    Assert.Equal("old", caps.Model);

    var ready = new WWAN_READY_STATE { Imsi = "old" };
    Assert.Equal(WwanRequestStatus.NotInitialized, WirelessWAN.GetReadyState(parms, ready));
    Assert.Equal("old", ready.Imsi);
    // No ISDN array is created on failure.
    Assert.Null(ready.IsdnList);

    string id = "old";
    Assert.Equal(WwanRequestStatus.NotInitialized, WirelessWAN.GetSIMID(parms, ref id));
    Assert.Equal("old", id);

    var provider = new WWAN_PROVIDER();
    var registration = new WWAN_REGISTRATION { Provider = provider };
    Assert.Equal(WwanRequestStatus.NotInitialized, WirelessWAN.GetRegisterState(parms, registration));
    // The provider must be the same object, not just an equal one: the existing Provider must not
    // be replaced.
    Assert.Same(provider, registration.Provider);

    var message = new WWAN_SMS_READ_RESULT();
    Assert.Equal(WwanRequestStatus.NotInitialized, WirelessWAN.ReadSms(parms, new WWAN_SMS_READ_REQUEST(), message));
    Assert.Null(message.MessageData);
    // resultCode stays Max, so a NotInitialized call never writes it.
    Assert.Equal(WwanResult.Max, parms.resultCode);
  }
}
