/*
 * Runs one WWAN session against WirelessWAN from start to finish. It initializes, queries the
 * device, sends the PIN from the first argument, registers, provisions a context and sets SMS
 * options. It then sends, reads back and deletes the second argument as an SMS before shutting
 * down. Every call goes through Show, which prints its status, and query results are printed even
 * when the call failed.
 */
#region Namespaces

using System;
using System.Text;
using IxroVex.WWAN;

#endregion

namespace IxroVex.Example
{
  #region Nested Types

  /// <summary>
  /// IxroVex's example: one WWAN session through WirelessWAN, printing each status, result code
  /// and the values returned. Usage: IxroVex.Example.exe PIN TEXT (the PIN to enter, the SMS text
  /// to send, store, read back and delete).
  /// </summary>
  public static class Program
  {
    /// <summary>
    /// One instance is passed to every request call, so the resultCode that Show prints is whatever
    /// the latest request left in it; nothing resets it between calls.
    /// </summary>
    static WWanRequestParameters parms = new WWanRequestParameters();

    // A request's result code is only written when its status is Success.
    static void Show(string step, WwanRequestStatus status, bool request = true)
    {
      // The calls that take no parms (Initialize, GetCurrentAccessFlags, GetDeviceCaps and
      // Shutdown) pass request as false, so a resultCode left by an earlier request is not printed
      // with them.
      if (request && status == WwanRequestStatus.Success)
        Console.WriteLine("{0}: {1}, result {2}", step, status, parms.resultCode);
      else
        Console.WriteLine("{0}: {1}", step, status);
    }

    public static int Main(string[] args)
    {
      if (args.Length != 2)
      {
        Console.Error.WriteLine("usage: IxroVex.Example.exe PIN TEXT");
        // Exit code 2 marks a wrong argument count and 1 a failed Initialize; every later failure
        // is only printed, and the run still returns 0.
        return 2;
      }

      WwanRequestStatus status = WirelessWAN.Initialize();
      Show("Initialize", status, false);
      if (status != WwanRequestStatus.Success)
        return 1;

      AccessFlags flags = 0;
      Show("GetCurrentAccessFlags", WirelessWAN.GetCurrentAccessFlags(ref flags), false);
      Console.WriteLine("  access flags: {0}", flags);

      WWAN_DEVICE_CAPS caps = new WWAN_DEVICE_CAPS();
      Show("GetDeviceCaps", WirelessWAN.GetDeviceCaps(caps), false);
      Console.WriteLine("  {0} {1}, firmware {2}, {3}, data {4}", caps.Manufacturer, caps.Model,
        caps.FirmwareInfo, caps.WwanCellularClass, caps.WwanDataClass);

      WWAN_READY_STATE ready = new WWAN_READY_STATE();
      Show("GetReadyState", WirelessWAN.GetReadyState(parms, ready));
      Console.WriteLine("  state {0}, IMSI {1}, IMEI {2}, ISDN {3}", ready.State, ready.Imsi, ready.Imei,
        string.Join(", ", ready.IsdnList));

      string simId = "";
      Show("GetSIMID", WirelessWAN.GetSIMID(parms, ref simId));
      Console.WriteLine("  SIM ID {0}", simId);

      WWAN_PIN_STATE pinState = new WWAN_PIN_STATE();
      Show("GetPinState", WirelessWAN.GetPinState(parms, pinState));
      Console.WriteLine("  {0}, {1} attempts left", pinState.PinType, pinState.AttemptsRemaining);

      WWAN_SET_PIN pin = new WWAN_SET_PIN();
      pin.PinAction = WWAN_PIN_ACTION.WwanPinActionSend;
      pin.PinType = WWAN_PIN_TYPE.WwanPinTypePin;
      pin.Pin = args[0];
      Show("SetPin (send " + args[0] + ")", WirelessWAN.SetPin(parms, pin));

      WWAN_PROVIDER_LIST networks = new WWAN_PROVIDER_LIST();
      Show("GetAvailableNetworks", WirelessWAN.GetAvailableNetworks(parms, networks));
      foreach (WWAN_PROVIDER provider in networks.Providers)
        Console.WriteLine("  {0} {1}: {2}", provider.ProviderId, provider.Name, provider.State);

      WWAN_REGISTRATION registration = new WWAN_REGISTRATION();
      registration.RegisterMode = WWAN_REGISTER_MODE.WwanRegisterModeAutomatic;
      Show("SetRegisterState (automatic)", WirelessWAN.SetRegisterState(parms, registration));
      // This is a fresh object, so the mode and state printed below come only from
      // GetRegisterState and not from the automatic mode set just above.
      registration = new WWAN_REGISTRATION();
      Show("GetRegisterState", WirelessWAN.GetRegisterState(parms, registration));
      Console.WriteLine("  {0}, {1}, provider {2} {3}", registration.RegisterMode, registration.RegisterState,
        registration.Provider.ProviderId, registration.Provider.Name);

      WWAN_PACKET_SERVICE packet = new WWAN_PACKET_SERVICE();
      Show("GetPacketService", WirelessWAN.GetPacketService(parms, packet));
      // DataClass is a raw uint of WWAN_DATA_CLASS bits; the cast makes the console print member
      // names instead of a number.
      Console.WriteLine("  {0}, data {1}", packet.AttachState, (WWAN_DATA_CLASS)packet.DataClass);

      WWAN_SIGNAL_STATE signal = new WWAN_SIGNAL_STATE();
      signal.RssiInterval = 5;
      signal.RssiThreshold = 2;
      Show("SetSignalSuggestion (every 5 s, by 2)", WirelessWAN.SetSignalSuggestion(parms, signal));

      WWAN_CONTEXT context = new WWAN_CONTEXT();
      // This ties the context to the provider that the registration query just reported.
      context.ProviderId = registration.Provider.ProviderId;
      context.AccessString = "internet";
      context.AuthenticationType = WWAN_CONTEXT_AUTHENTICATION.WwanContextAuthenticationNone;
      WWAN_CONTEXT_LIST contexts = new WWAN_CONTEXT_LIST();
      contexts.ContextList = new WWAN_CONTEXT[] { context };
      Show("SetProvisionedContexts (internet)", WirelessWAN.SetProvisionedContexts(parms, contexts));

      WWAN_SMS_CONFIG config = new WWAN_SMS_CONFIG();
      config.SmscAddress = "+15550199";
      config.ConfigFlags = WWAN_SMS_CFG_FLAGS.VP_VALID;
      config.ValiditySeconds = 86400;
      Show("SetSmsConfiguration", WirelessWAN.SetSmsConfiguration(parms, config));
      // The object is replaced again, so the SMSC, flags and validity printed below are what the
      // device returns rather than what was just set.
      config = new WWAN_SMS_CONFIG();
      Show("GetSmsConfiguration", WirelessWAN.GetSmsConfiguration(parms, config));
      Console.WriteLine("  SMSC {0}, {1}, valid {2} s", config.SmscAddress, config.ConfigFlags, config.ValiditySeconds);

      WWAN_SMS_LOCATION location = new WWAN_SMS_LOCATION();
      WWAN_SMS_SEND_REQUEST send = new WWAN_SMS_SEND_REQUEST();
      // This one location object is shared by SendSms, ReadSms and DeleteSms, so the read and the
      // delete address the message that the send stored.
      send.Location = location;
      send.SendDcs = WWAN_SMS_DCS.ASCII_8BIT;
      send.Address = "+15550123";
      send.SendFlags = WWAN_SMS_SEND_FLAGS.STORE;
      // Encoding.ASCII turns any non-ASCII character of the text into '?', and the read-back below
      // decodes with ASCII as well.
      send.MessageData = Encoding.ASCII.GetBytes(args[1]);
      Show("SendSms (stored in mailbox 0, message 0)", WirelessWAN.SendSms(parms, send));

      WWAN_SMS_READ_REQUEST read = new WWAN_SMS_READ_REQUEST();
      read.Location = location;
      read.RequestDcs = WWAN_SMS_DCS.ASCII_8BIT;
      WWAN_SMS_READ_RESULT message = new WWAN_SMS_READ_RESULT();
      Show("ReadSms", WirelessWAN.ReadSms(parms, read, message));
      Console.WriteLine("  to {0}: \"{1}\"", message.Address, Encoding.ASCII.GetString(message.MessageData));

      Show("DeleteSms", WirelessWAN.DeleteSms(parms, location));

      // Shutdown comes last, after the stored message is deleted; its status is printed but does
      // not change the exit code.
      Show("Shutdown", WirelessWAN.Shutdown(), false);
      return 0;
    }
  }

  #endregion
}
