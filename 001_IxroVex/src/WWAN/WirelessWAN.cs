using System;
using System.Runtime.InteropServices;
using System.Text;
using IxroVex.Runtime.InteropServices;
using System.Windows.Forms;

namespace IxroVex.WWAN
{
	/// <summary>
	/// Static wrapper over the native WWAN session manager. Most request methods follow one
	/// pattern: copy the request parameters and input structs into byte buffers, call native, and
	/// only on Success copy the buffers back into the caller's objects. On any other status the
	/// caller's result code and output objects are left as they were.
	/// </summary>
	public class WirelessWAN
	{
		// Internal data types
		static WwanIndicationsWindow myIndicationsWindow = null;

		// P/Invoke prototypes
		#region Pinvoke
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus InitializeNative();
		/// <summary>
		/// Every native call below receives its structs as raw byte arrays produced by Marshalling,
		/// so each internal struct's layout must match the native declaration exactly.
		/// </summary>
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus ShutdownNative();
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus GetCurrentAccessFlagsNative(ref AccessFlags accessFlags);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus SetCurrentAccessFlagsNative(AccessFlags accessFlags);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern void SetIndicationsListenerNative(IntPtr windowHandle);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern void SetIndicationsStateNative(bool enable);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus GetDeviceCapsNative(byte[] capsStruct);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus GetReadyStateNative(byte[] requestBytes, byte[] readyStateBytes, byte[] isdns);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus GetPinStateNative(byte[] requestBytes, byte[] pinState);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus SetPinNative(byte[] requestBytes, byte[] SetPin);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus GetAvailableNetworksNative(byte[] requestBytes, byte[] AvailbleNetworks, byte[] providers);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus GetRegisterStateNative(byte[] requestBytes, byte[] registration);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus SetRegisterStateNative(byte[] requestBytes, byte[] registration);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus GetPacketServiceNative(byte[] requestBytes, byte[] packetService);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus SetSignalSuggestionNative(byte[] requestBytes, byte[] SignalState);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus SetProvisionedContextsNative(byte[] requestBytes, byte[] ContextList, byte[] contexts);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus GetSmsCapsNative(byte[] capsBytes, byte[] mailboxes);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus ReadSmsNative(byte[] requestBytes, byte[] Request, byte[] readResult, byte[] msg);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus DeleteSmsNative(byte[] requestBytes, ref WWAN_SMS_LOCATION Location);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus SendSmsNative(byte[] requestBytes, byte[] SendRequest, byte[] msg);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus GetSmsConfigurationNative(byte[] requestBytes, byte[] config);
		[DllImport("PtxPinvokeSdk.dll")]
		private static extern WwanRequestStatus SetSmsConfigurationNative(byte[] requestBytes, byte[] config);
		/// <summary>
		/// This import comes from a different native library than the rest and returns the SIM ID
		/// through a caller-sized StringBuilder.
		/// </summary>
		[DllImport("PtxSdkCommon.dll")]
		private static extern WwanRequestStatus wwan_GetSIMID(byte[] requestBytes, StringBuilder builder, int size);
		#endregion

		/// <summary>
		/// Initializes the Wireles WAN session manager.
		/// </summary>
		/// <returns>
		///	 WwanRequestStatus.Success if the call succeeds;
		///	 otherwise WwanRequestStatus.InitializeError if some error occurred
		/// when initializing the WWAN Session Manager.
		/// </returns>
		public static WwanRequestStatus Initialize()
		{
			// Must succeed before any other call in this class is made.
			return InitializeNative();
		}

		/// <summary>
		/// Closes the Wireless WAN session manager.
		/// </summary>
		/// <remarks>During a shutdown of the application, call the  
		/// Shutdown function to release all WWAN reources that are in use. 
		/// This function immediately closes all communications with the 
		/// WWAN session manager. No further WWAN calls can be made after 
		/// this function returns.</remarks>
		public static WwanRequestStatus Shutdown()
		{
			return ShutdownNative();
		}

		/// <summary>
		/// Returns the access allowed for the calling application. The caller must have
		/// administrator privilege.
		/// </summary>
		/// <param name="accessFlags">an AccessFlags where function places the current access flags</param>
		public static WwanRequestStatus GetCurrentAccessFlags(ref AccessFlags accessFlags)
		{
			return GetCurrentAccessFlagsNative(ref accessFlags);
		}

		/// <summary>
		/// Sets the access allowed for the calling application. The caller must have
		/// administrator privilege.
		/// </summary>
		public static WwanRequestStatus SetCurrentAccessFlags(AccessFlags accessFlags)
		{
			return SetCurrentAccessFlagsNative(accessFlags);
		}

		/// <summary>
		/// Registers the specified listener with the indications subsystem in the WWAN session manager.
		/// </summary>
		/// <remarks>
		/// Multiple registrations are not allowed. The current registration must be removed
		/// by calling wwan_SetIndicationsListener( NULL ) before a new listener
		/// can be added. PRIVILEGE: The caller must 
		/// have administrator privilege.
		/// </remarks>
		public static void SetIndicationsListener(IndicationsListener listener)
		{
			// The old registration is removed in native and its window disposed before a new one
			// is created, so at most one window ever holds a listener.
			if (myIndicationsWindow!=null)
			{
				SetIndicationsListenerNative(IntPtr.Zero);
				myIndicationsWindow.Dispose();
				myIndicationsWindow = null;
			}

			// A null listener only removes the old registration and window.
			if (listener!=null)
			{
				// The window must exist before its handle is passed to native, because native
				// posts indications to that handle.
				myIndicationsWindow = WwanIndicationsWindow.CreateWindow(listener);
				SetIndicationsListenerNative(myIndicationsWindow.GetWindowHandle());
			}
		}

		/// <summary>
		/// Activates or deactivates indication monitoring in the driver for each present watch list.
		/// </summary>
		public static void SetIndicationsState(bool enable)
		{
			SetIndicationsStateNative(enable);
		}

		/// <summary>
		/// Retrieves static capability information about the device.
		/// </summary>
		/// <remarks>These capabilities do not change while the device is operating, and are
		/// normally queried only once when the application starts. The returned information 
		/// includes the manufacturer identification of the module, the model, firmware 
		/// information, and some generic capabilities.
		/// </remarks>
		public static WwanRequestStatus GetDeviceCaps(WWAN_DEVICE_CAPS caps)
		{
			// Unlike the request methods, this call takes no request parameters and has no result
			// code to copy back.
			if (caps == null)
				throw new ArgumentNullException("The capabilities object must not be null."); 

			// The default struct is marshalled only to get a buffer of the right size for native
			// to fill.
			DeviceCapsInternal capsInternal = new DeviceCapsInternal();
			byte[] capsBytes = Marshalling.StructToByte(capsInternal);

			WwanRequestStatus rv = GetDeviceCapsNative(capsBytes);
			// On failure the caller's caps object is left untouched.
			if (rv != WwanRequestStatus.Success)
				return rv;

			capsInternal = (DeviceCapsInternal)Marshalling.ByteToStruct(capsBytes, typeof(DeviceCapsInternal));

			// Native returns plain numeric fields, which are cast to the public enums here. Values
			// outside an enum's defined members still pass through unchanged.
			caps.WwanDeviceType = (WWAN_DEVICE_TYPE) capsInternal.WwanDeviceType;
			caps.WwanCellularClass = (WWAN_CELLULAR_CLASS) capsInternal.WwanCellularClass;
			caps.WwanVoiceClass = (WWAN_VOICE_CLASS) capsInternal.WwanVoiceClass;
			caps.WwanSimClass = (WWAN_SIM_CLASS) capsInternal.WwanSimClass;
			caps.WwanDataClass = (WWAN_DATA_CLASS) capsInternal.WwanDataClass;
			caps.Manufacturer = capsInternal.Manufacturer;
			caps.Model = capsInternal.Model;
			caps.FirmwareInfo = capsInternal.FirmwareInfo;
			caps.MaxActivatedContexts = capsInternal.MaxActivatedContexts;

			return WwanRequestStatus.Success;
		}

		/// <summary>
		/// Retrieves the ready state of the device, the device's International Mobile Equipment Identity (IMEI),
		/// the subscriber's International Mobile Subscriber Identity (IMSI), and the subscriber's ISDN number.
		/// </summary>
		public static WwanRequestStatus GetReadyState(WWanRequestParameters parms, WWAN_READY_STATE readyState)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (readyState == null)
				throw new ArgumentNullException("The ready state object must not be null.");

			// Allocate the buffer for the ISDN list, up to 256 bytes
			byte[] isdns = new byte[256];

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			// The wait handle travels as a 32-bit integer inside the request struct, which assumes
			// handles fit in 32 bits on this platform.
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			ReadyStateInternal rsInternal = new ReadyStateInternal();
			rsInternal.IsdnListSize = 256;
			byte[] rsBytes = Marshalling.StructToByte(rsInternal);

			// The native call writes both the ready state and the ISDN list into the buffers
			// passed in.
			WwanRequestStatus rv = GetReadyStateNative(paramsBytes, rsBytes, isdns);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			// resultCode is the device-level outcome. It is separate from the returned
			// WwanRequestStatus, which only reports whether the request itself was carried out.
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			rsInternal = (ReadyStateInternal)Marshalling.ByteToStruct(rsBytes, typeof(ReadyStateInternal));

			// The list is read as tab-separated UTF-16 text up to its trailing zero bytes. For
			// example, "A\tB" followed by zero bytes yields "A" and "B".
			string isdnList = Encoding.Unicode.GetString(isdns,0,isdns.Length).TrimEnd('\0');
			string[] elements = isdnList.Split(new char[] {'\t'});

			readyState.State = (WWAN_READY_STATE_FLAGS) rsInternal.State;
			readyState.Imsi = rsInternal.Imsi;
			readyState.Imei = rsInternal.Imei;
			readyState.IsdnList = elements;
			
			return WwanRequestStatus.Success;
		}

		/// <summary>
		/// Returns the current state of the device PIN system.
		/// </summary>
		public static WwanRequestStatus GetPinState(WWanRequestParameters parms, WWAN_PIN_STATE pinState)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (pinState == null)
				throw new ArgumentNullException("The PIN state object must not be null.");

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			PinStateInternal pinStateInternal = new PinStateInternal();
			byte[] pinStateBytes = Marshalling.StructToByte(pinStateInternal);

			// The PIN state buffer starts from a default struct and is filled in by native.
			WwanRequestStatus rv = GetPinStateNative(paramsBytes, pinStateBytes);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			pinStateInternal = (PinStateInternal)Marshalling.ByteToStruct(pinStateBytes, typeof(PinStateInternal));

			pinState.PinType = (WWAN_PIN_TYPE) pinStateInternal.PinType;
			pinState.PinFormat = (WWAN_PIN_FORMAT) pinStateInternal.PinFormat;
			pinState.PinLengthMin = pinStateInternal.PinLengthMin;
			pinState.PinLengthMax = pinStateInternal.PinLengthMax;
			pinState.AttemptsRemaining = pinStateInternal.AttemptsRemaining;

			return rv;
		}

		/// <summary>
		/// Performs an action on a PIN other than disabling authentication (e.g., enter, change, 
		/// unblock) or sets or resets a device lock (e.g.; SIM or handset lock). It also enables 
		/// or disables PIN requests for authentication.
		/// </summary>
		public static WwanRequestStatus SetPin(WWanRequestParameters parms, WWAN_SET_PIN SetPin)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (SetPin == null)
				throw new ArgumentNullException("The set PIN object must not be null.");

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			SetPinInternal setPinInternal = new SetPinInternal();
			// Enums are flattened to uint because the native struct uses unsigned 32-bit fields.
			setPinInternal.PinAction = (uint) SetPin.PinAction;
			setPinInternal.PinType = (uint) SetPin.PinType;
			setPinInternal.Pin = SetPin.Pin;
			setPinInternal.NewPin = SetPin.NewPin;
			byte[] setPinBytes = Marshalling.StructToByte(setPinInternal);

			WwanRequestStatus rv = SetPinNative(paramsBytes, setPinBytes);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			return rv;
		}

		/// <summary>
		/// Retrieves the ID of the present SIM card.
		/// </summary>
		/// <param name="parameters">A <see cref="WWanRequestParameters"/> structure that describes the request parameters.</param>
		/// <param name="id">A string that receives the SIM ID.</param>
		/// <returns>A <see cref="WwanRequestStatus"/> representing the status of the operation.</returns>
		public static WwanRequestStatus GetSIMID(WWanRequestParameters parameters, ref string id)
		{
			if (parameters == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			// Although id is an output, a non-null value must be passed in, for example an empty
			// string.
			if (id == null)
				throw new ArgumentNullException("The ID object must not be null.");

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parameters.hWaitForAsyncCompletion.ToInt32();
			byte[] requestBytes = Marshalling.StructToByte(paramsInternal);

			// Capacity 32 matches the size argument in the call below, so native cannot be told it
			// has more room than the builder holds.
			StringBuilder sb = new StringBuilder(32);

			WwanRequestStatus rv = wwan_GetSIMID(requestBytes, sb, 32);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(requestBytes, typeof(RequestParametersInternal));
			parameters.resultCode = (WwanResult)paramsInternal.resultCode;

			id = sb.ToString();

			return rv;
		}


		/// <summary>
		/// Returns a list of network providers currently available.
		/// </summary>
		public static WwanRequestStatus GetAvailableNetworks(WWanRequestParameters parms, WWAN_PROVIDER_LIST providerList)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (providerList == null)
				throw new ArgumentNullException("The provider list object must not be null.");

			// Room for at most 20 providers. ProviderListSize carries this size in bytes, not as a
			// count, so native knows the capacity.
			int arrayBufferSize = 20 * Marshalling.Sizeof(new RegProviderInternal());

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			ProviderListInternal providerListInternal = new ProviderListInternal();
			providerListInternal.ProviderListSize = (uint)arrayBufferSize;
			byte[] providerListBytes = Marshalling.StructToByte(providerListInternal);

			byte[] providerBytes = new byte[arrayBufferSize];

			WwanRequestStatus rv = GetAvailableNetworksNative(paramsBytes, providerListBytes, providerBytes);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			providerListInternal = (ProviderListInternal)Marshalling.ByteToStruct(providerListBytes, typeof(ProviderListInternal));
			// The whole buffer is converted, giving 20 entries. Only the first ProviderCount of
			// them are copied out below.
			RegProviderInternal[] providersInternal = (RegProviderInternal[]) Marshalling.ByteToStructArray(providerBytes, typeof(RegProviderInternal));

			// ProviderCount comes from native and must not exceed 20, the number of entries in
			// providersInternal.
			providerList.Providers = new WWAN_PROVIDER[providerListInternal.ProviderCount];
			for (int i=0; i<providerListInternal.ProviderCount; i++)
			{
				providerList.Providers[i] = new WWAN_PROVIDER();
				providerList.Providers[i].ProviderId = providersInternal[i].ProviderId;
				providerList.Providers[i].State = (WWAN_PROVIDER_STATE) providersInternal[i].State;
				providerList.Providers[i].Name = providersInternal[i].Name;
			}

			return WwanRequestStatus.Success;
		}

		/// <summary>
		/// Retrieves either the current device registration state, or the registration state of the home provider.
		/// </summary>
		public static WwanRequestStatus GetRegisterState(WWanRequestParameters parms, WWAN_REGISTRATION registration)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (registration == null)
				throw new ArgumentNullException("The registration object must not be null.");

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			RegistrationInternal registrationInternal = new RegistrationInternal();
			byte[] registrationBytes = Marshalling.StructToByte(registrationInternal);

			WwanRequestStatus rv = GetRegisterStateNative(paramsBytes, registrationBytes);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			registrationInternal = (RegistrationInternal)Marshalling.ByteToStruct(registrationBytes, typeof(RegistrationInternal));

			registration.RegisterMode = (WWAN_REGISTER_MODE) registrationInternal.RegisterMode;
			registration.RegisterState = (WWAN_REGISTER_STATE) registrationInternal.RegisterState;
			// A fresh provider object is always assigned, replacing any provider the caller
			// attached.
			registration.Provider = new WWAN_PROVIDER();
			registration.Provider.ProviderId = registrationInternal.Provider.ProviderId;
			registration.Provider.State = (WWAN_PROVIDER_STATE) registrationInternal.Provider.State;
			registration.Provider.Name = registrationInternal.Provider.Name;

			return rv;
		}

		/// <summary>
		/// Sets additional registration preference, such as registercation mode.
		/// </summary>
		public static WwanRequestStatus SetRegisterState(WWanRequestParameters parms, WWAN_REGISTRATION registration)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (registration == null)
				throw new ArgumentNullException("The register state object must not be null.");

			// A missing provider is replaced with an empty one so its fields can be copied into
			// the internal struct. This change is visible to the caller afterwards.
			if (registration.Provider == null)
				registration.Provider = new WWAN_PROVIDER();

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			RegistrationInternal registrationInternal = new RegistrationInternal();
			registrationInternal.RegisterMode = (uint)registration.RegisterMode;
			registrationInternal.RegisterState = (uint)registration.RegisterState;
			registrationInternal.Provider.ProviderId = registration.Provider.ProviderId;
			registrationInternal.Provider.State = (uint)registration.Provider.State;
			registrationInternal.Provider.Name = registration.Provider.Name;
			byte[] registrationBytes = Marshalling.StructToByte(registrationInternal);

			WwanRequestStatus rv = SetRegisterStateNative(paramsBytes, registrationBytes);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			return rv;
		}

		/// <summary>
		/// Gets the current status of the WWAN device packet data services, including the 
		/// available data class(es) and the current attach state.
		/// </summary>
		public static WwanRequestStatus GetPacketService(WWanRequestParameters parms, WWAN_PACKET_SERVICE packetService)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (packetService == null)
				throw new ArgumentNullException("The packet service object must not be null.");

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			PacketServiceInternal packetServiceInternal = new PacketServiceInternal();
			byte[] packetServiceBytes = Marshalling.StructToByte(packetServiceInternal);

			WwanRequestStatus rv = GetPacketServiceNative(paramsBytes, packetServiceBytes);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			packetServiceInternal = (PacketServiceInternal)Marshalling.ByteToStruct(packetServiceBytes, typeof(PacketServiceInternal));

			packetService.AttachState = (WWAN_ATTACH_STATE) packetServiceInternal.AttachState;
			packetService.DataClass = packetServiceInternal.DataClass;

			return rv;
		}

		/// <summary>
		/// Sets information about the signal strength parameters to be used to decide when to indicate 
		/// a signal-state change to the application
		/// </summary>
		public static WwanRequestStatus SetSignalSuggestion(WWanRequestParameters parms, WWAN_SIGNAL_STATE signalState)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (signalState == null)
				throw new ArgumentNullException("The signal state object must not be null.");

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			// The public signal-state object is marshalled directly, without an internal copy, so
			// its own layout must match the native struct.
			byte[] signalStateBytes = Marshalling.StructToByte(signalState);

			WwanRequestStatus rv = SetSignalSuggestionNative(paramsBytes, signalStateBytes);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			return rv;
		}

		/// <summary>
		/// Session Manager shall ensure that list, i.e., deleted contexts de-activated, and new contexts added
		/// Subsequently, device contexts are a set identical to the list passed as input, 
		/// and the underlying WWAN device is up and running.
		/// The application could gratuitously and frequently call this API. So the Session Manager must 
		/// assume duplicate context list, and if it finds so, simply return with out doing anything with the device.
		/// The session manager must not maintain per context state.
		/// </summary>
		public static WwanRequestStatus SetProvisionedContexts(WWanRequestParameters parms, WWAN_CONTEXT_LIST ContextList)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (ContextList == null)
				throw new ArgumentNullException("The context list object must not be null.");

			// Size in bytes of the packed context array. For example, 3 contexts take 3 times the
			// size of one ContextInternal.
			int arrayBufferSize = ContextList.ContextList.Length * Marshalling.Sizeof(new ContextInternal());

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			ContextListInternal contextListInternal = new ContextListInternal();
			// The count and the byte size are both sent, and both are derived from the same array
			// length so they stay consistent.
			contextListInternal.ContextCount = (uint)ContextList.ContextList.Length;
			contextListInternal.ContextListSize = (uint)arrayBufferSize;
			byte[] contextListBytes = Marshalling.StructToByte(contextListInternal);

			ContextInternal[] contextsInternal = new ContextInternal[ContextList.ContextList.Length];
			for (int i=0; i<ContextList.ContextList.Length; i++)
			{
				contextsInternal[i] = new ContextInternal();
				contextsInternal[i].ProviderId = ContextList.ContextList[i].ProviderId;
				contextsInternal[i].ActivationState = (uint) ContextList.ContextList[i].ActivationState;
				contextsInternal[i].AccessString = ContextList.ContextList[i].AccessString;
				contextsInternal[i].AuthenticationType = (uint)ContextList.ContextList[i].AuthenticationType;
				contextsInternal[i].UserName = ContextList.ContextList[i].UserName;
				contextsInternal[i].Password = ContextList.ContextList[i].Password;
			}
			// Contexts are packed back to back in the same order as the caller's list.
			byte[] contextBytes = Marshalling.StructArrayToByte(contextsInternal, typeof(ContextInternal));

			WwanRequestStatus rv = SetProvisionedContextsNative(paramsBytes, contextListBytes, contextBytes);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;
			
			return rv;
		}

		/// <summary>
		/// Gets all SMS capabilities supported by the WWAN device.
		/// </summary>
		public static WwanRequestStatus GetSmsCaps(WWAN_SMS_CAPS capabilities)
		{
			if (capabilities == null)
				throw new ArgumentNullException("The SMS capabilities object must not be null."); 

			SmsCapsInternal smsCapsInternal = new SmsCapsInternal();
			// The mailbox buffer is 256 bytes. MailboxListSize tells native that capacity, so the
			// two values must change together.
			smsCapsInternal.MailboxListSize = 256;
			byte[] mailboxBytes = new byte[256];
			byte[] smsCapsBytes = Marshalling.StructToByte(smsCapsInternal);

			WwanRequestStatus rv = GetSmsCapsNative(smsCapsBytes, mailboxBytes);
			if (rv != WwanRequestStatus.Success)
				return rv;
			
			smsCapsInternal = (SmsCapsInternal)Marshalling.ByteToStruct(smsCapsBytes, typeof(SmsCapsInternal));
			MailboxCapsInternal[] mailboxListInternal = (MailboxCapsInternal[])Marshalling.ByteToStructArray(mailboxBytes, typeof(MailboxCapsInternal));

			capabilities.SupportedDcs = smsCapsInternal.SupportedDcs;
			// MailboxCount from native sets how many of the converted entries are used. It must
			// not exceed what fits in 256 bytes.
			capabilities.MailBoxes = new WWAN_SMS_MAILBOX_CAPS[smsCapsInternal.MailboxCount];
			for (int i=0; i<smsCapsInternal.MailboxCount; i++)
			{
				capabilities.MailBoxes[i] = new WWAN_SMS_MAILBOX_CAPS();
				capabilities.MailBoxes[i].MailboxCaps = (WWAN_SMS_MAILBOX) mailboxListInternal[i].MailboxCaps;
				capabilities.MailBoxes[i].CurrentMessages = mailboxListInternal[i].CurrentMessages;
				capabilities.MailBoxes[i].MaxMessages = mailboxListInternal[i].MaxMessages;
			}

			return rv;
		}

		/// <summary>
		/// Reads a message from the specified SMS storage location. The caller may optionally specify that 
		/// the message be converted to a particular DCS format if the device firmware supports the requested conversion.
		/// </summary>
		public static WwanRequestStatus ReadSms(WWanRequestParameters parms, WWAN_SMS_READ_REQUEST Request, WWAN_SMS_READ_RESULT readResult)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (Request == null)
				throw new ArgumentNullException("The SMS read request object must not be null.");

			if (readResult == null)
				throw new ArgumentNullException("The SMS read response object must not be null.");

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			SmsReadRequestInternal readRequestInternal = new SmsReadRequestInternal();
			readRequestInternal.Location.MailboxIndex = Request.Location.MailboxIndex;
			readRequestInternal.Location.MessageIndex = Request.Location.MessageIndex;
			readRequestInternal.RequestDcs = (uint)Request.RequestDcs;
			byte[] smsReadRequestBytes = Marshalling.StructToByte(readRequestInternal);

			SmsReadResultInternal readResultInternal = new SmsReadResultInternal();
			byte[] readResultBytes = Marshalling.StructToByte(readResultInternal);

			// The buffer size was increased to 576 because testing resulted in a WWansSMS module 
			// pack failure that did not free already allocated memory.
			byte[] msg = new byte[576];

			WwanRequestStatus rv = ReadSmsNative(paramsBytes, smsReadRequestBytes, readResultBytes, msg);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			readResultInternal = (SmsReadResultInternal)Marshalling.ByteToStruct(readResultBytes, typeof(SmsReadResultInternal));

			readResult.Location.MailboxIndex = readResultInternal.Location.MailboxIndex;
			readResult.Location.MessageIndex = readResultInternal.Location.MessageIndex;
			readResult.ReadDcs = (WWAN_SMS_DCS)readResultInternal.ReadDcs;
			readResult.Timestamp = readResultInternal.Timestamp;
			// Only spaces are trimmed from the fixed-width address field. Other padding characters
			// stay in the string.
			readResult.Address = readResultInternal.Address.Trim(new char[] {' '});
			readResult.MsgFlags = (WWAN_SMS_MSG_FLAGS)readResultInternal.MsgFlags;
			readResult.Priority = (WWAN_SMS_PRIORITY)readResultInternal.Priority;
			// MessageData is sized from MsgSize as reported by native. The copy below requires
			// MsgSize to be no more than 576, the length of msg.
			readResult.MessageData = new byte[readResultInternal.MsgSize];
			System.Array.Copy(msg,0,readResult.MessageData,0,(int)readResultInternal.MsgSize);

			return rv;
		}

		/// <summary>
		/// Deletes an SMS message from the specified storage location.
		/// </summary>
		public static WwanRequestStatus DeleteSms(WWanRequestParameters parms, WWAN_SMS_LOCATION Location)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");
			
			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			// The location is passed by reference straight to native, without an internal struct
			// copy, so its layout must match the native declaration.
			WwanRequestStatus rv = DeleteSmsNative(paramsBytes, ref Location);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			return rv;
		}

		/// <summary>
		/// Sends an SMS message. A sent message is also stored in a device mailbox if so configured.
		/// </summary>
		public static WwanRequestStatus SendSms(WWanRequestParameters parms, WWAN_SMS_SEND_REQUEST SendRequest)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (SendRequest == null)
				throw new ArgumentNullException("The SMS semd request object must not be null.");

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			SmsSendRequestInternal smsSendInternal = new SmsSendRequestInternal();
			smsSendInternal.Location = SendRequest.Location;
			smsSendInternal.Priority = (uint)SendRequest.Priority;
			smsSendInternal.SendDcs = (uint)SendRequest.SendDcs;
			smsSendInternal.Address = SendRequest.Address;
			smsSendInternal.SendFlags = (uint)SendRequest.SendFlags;
			// MsgSize is the byte length of MessageData. MsgOffset 0 means the data sits at the
			// start of the separate buffer passed to native.
			smsSendInternal.MsgSize = (uint)SendRequest.MessageData.Length;
			smsSendInternal.MsgOffset = 0;
			byte[] smsSendInternalBytes = Marshalling.StructToByte(smsSendInternal);

			// The message bytes go to native as the caller's own array, with no intermediate copy.
			WwanRequestStatus rv = SendSmsNative(paramsBytes, smsSendInternalBytes, SendRequest.MessageData);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			return rv;
		}

		/// <summary>
		/// Gets the current SMS configuration.
		/// </summary>
		public static WwanRequestStatus GetSmsConfiguration(WWanRequestParameters parms, WWAN_SMS_CONFIG Config)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (Config == null)
				throw new ArgumentNullException("The SMS configuration object must not be null.");

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			SmsConfigInternal configInternal = new SmsConfigInternal();
			// Starts from a default config that native fills in. Only the fields copied below
			// reach the caller.
			byte[] configBytes = Marshalling.StructToByte(configInternal);

			WwanRequestStatus rv = GetSmsConfigurationNative(paramsBytes, configBytes);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			configInternal = (SmsConfigInternal)Marshalling.ByteToStruct(configBytes, typeof(SmsConfigInternal));

			Config.SmscAddress = configInternal.SmscAddress;
			Config.ConfigFlags = (WWAN_SMS_CFG_FLAGS)configInternal.ConfigFlags;
			Config.ValiditySeconds = configInternal.ValiditySeconds;
			Config.EncodedPid = configInternal.EncodedPid;
			Config.EncodedDcs = configInternal.EncodedDcs;

			return rv;
		}

    /// <summary>
    /// Configures the device to send SMS messages to SMSC serivce center and also specifies
	/// which mailboxes should store messages that have been sent or received.
    /// </summary>
		public static WwanRequestStatus SetSmsConfiguration(WWanRequestParameters parms, WWAN_SMS_CONFIG Config)
		{
			if (parms == null)
				throw new ArgumentNullException("The request parameters object must not be null.");

			if (Config == null)
				throw new ArgumentNullException("The SMS configuration object must not be null.");

			RequestParametersInternal paramsInternal = new RequestParametersInternal();
			paramsInternal.hWaitForAsyncCompletion = parms.hWaitForAsyncCompletion.ToInt32();
			byte[] paramsBytes = Marshalling.StructToByte(paramsInternal);

			SmsConfigInternal configInternal = new SmsConfigInternal();
			// All five fields are always sent, so any field the caller did not set is sent with
			// its default value.
			configInternal.SmscAddress = Config.SmscAddress;
			configInternal.ConfigFlags = (uint)Config.ConfigFlags;
			configInternal.ValiditySeconds = Config.ValiditySeconds;
			configInternal.EncodedPid = Config.EncodedPid;
			configInternal.EncodedDcs = Config.EncodedDcs;
			byte[] configBytes = Marshalling.StructToByte(configInternal);

			WwanRequestStatus rv = SetSmsConfigurationNative(paramsBytes, configBytes);
			if (rv != WwanRequestStatus.Success)
				return rv;

			paramsInternal = (RequestParametersInternal)Marshalling.ByteToStruct(paramsBytes, typeof(RequestParametersInternal));
			parms.resultCode = (WwanResult)paramsInternal.resultCode;

			return rv;
		}
	}
}
