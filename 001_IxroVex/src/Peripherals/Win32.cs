/*
 * Collects the constants, enums and layout types used to talk to network, PCMCIA and SD/MMC
 * drivers: NDISUIO IOCTL codes and notification bits, general, 802.3 and 802.11 OID numbers,
 * slot-control IOCTL codes, and the structures and classes that hold those drivers' data. It
 * contains no methods. Its only constructor is private, so outside code uses its const and static
 * members without creating it. The layout types pair StructLayout with StructLength,
 * MarshalByValString and MarshalByValStruct from IxroVex.Runtime.InteropServices, and their
 * declared field order is their layout.
 */
using System;
using System.Resources;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using IxroVex.Utility;
using IxroVex.Runtime.InteropServices;

namespace IxroVex.Peripherals
{
	/// <summary>
	/// Inside this class the bare name Win32 means this class, so the slot-control members below
	/// must write Utility.Win32 to reach CtlCode, ACCESS_RIGHTS and CREATION_DISPOSITION in the
	/// other class of the same name.
	/// </summary>
	internal class Win32
	{
		#region External Peripheral Constants

		/// <summary>
		/// OtherPeripheralDevice sizes its marshaled strings from these two values plus one, giving
		/// 129 characters for Name and 257 for Description, so changing a value here also changes
		/// that layout.
		/// </summary>
		public const int MaxOtherPeripheralNameLen = 128;
		public const int MaxOtherPeripheralDescLen = 256;

		#endregion

		#region Notifiction IOCTLS and Value

		public const int IOCTL_NDISUIO_QUERY_BINDING = 0x12080C;
		public const int IOCTL_NDISUIO_REQUEST_NOTIFICATION = 0x12081C;
		public const int IOCTL_NDISUIO_CANCEL_NOTIFICATION = 0x120820;
		/// <summary>
		/// Unlike its neighbours this is static readonly rather than const, so it is not a
		/// compile-time constant and cannot be used as a switch case label or an attribute
		/// argument.
		/// </summary>
		public static readonly int IOCTL_NDISUIO_NIC_STATISTICS = 0x120824;

		/// <summary>
		/// Each notification value is a distinct single bit, so several can be OR-ed into one mask
		/// of the uint kind that dwNotificationTypes holds; for example, connect plus disconnect
		/// gives 0x0000000C.
		/// </summary>
		public const int NDISUIO_NOTIFICATION_RESET_START = 0x00000001;
		public const int NDISUIO_NOTIFICATION_RESET_END = 0x00000002;
		public const int NDISUIO_NOTIFICATION_MEDIA_CONNECT = 0x00000004;
		public const int NDISUIO_NOTIFICATION_MEDIA_DISCONNECT = 0x00000008;
		public const int NDISUIO_NOTIFICATION_BIND = 0x00000010;
		public const int NDISUIO_NOTIFICATION_UNBIND = 0x00000020;
		public const int NDISUIO_NOTIFICATION_ADAPTER_ARRIVAL = 0x00000040;
		public const int NDISUIO_NOTIFICATION_ADAPTER_REMOVAL = 0x00000080;
		/// <summary>
		/// The bit 0x100 is NDISUIO_NOTIFICATION_MEDIA_SPECIFIC_NOTIFICATION, below.
		/// </summary>
		public const int NDISUIO_NOTIFICATION_LINK_SPEED_CHANGE = 0x00000200;
		#endregion


		#region Query OID IOCTL and Values

		public const int IOCTL_NDISUIO_QUERY_OID_VALUE = 0x120804;

		/// <summary>
		/// A notification bit of its own, between ADAPTER_REMOVAL and LINK_SPEED_CHANGE.
		/// </summary>
		public const int NDISUIO_NOTIFICATION_MEDIA_SPECIFIC_NOTIFICATION = 0x00000100;
		#endregion

		#region 802.11 NDISUIO Constants
		//Wireless Connect Variables
		internal const string NDISUIO_DEVICE_NAME = "UIO1:";
		/// <summary>
		/// With no explicit values the members number from zero, so Connected is 0 and Disconnected
		/// is 1; reordering them swaps the numbers.
		/// </summary>
		internal enum NDIS_MEDIA_STATE
		{
			NdisMediaStateConnected,
			NdisMediaStateDisconnected
		}

		/// <summary>
		/// Members number from zero in declaration order, so WirelessLan is 1, NativeWiFi is 9 and
		/// Max is 10; inserting a member shifts every value after it.
		/// </summary>
		internal enum NDIS_PHYSICAL_MEDIUM
		{
			NdisPhysicalMediumUnspecified,
			NdisPhysicalMediumWirelessLan,
			NdisPhysicalMediumCableModem,
			NdisPhysicalMediumPhoneLine,
			NdisPhysicalMediumPowerLine,
			NdisPhysicalMediumDSL,
			NdisPhysicalMediumFibreChannel,
			NdisPhysicalMedium1394,
			NdisPhysicalMediumWirelessWan,
			NdisPhysicalMediumNativeWiFi,
			NdisPhysicalMediumMax
		}
		/// <summary>
		/// A C# struct without a StructLayout attribute is laid out sequentially by default, so
		/// these five uint fields stay in the order written.
		/// </summary>
		internal struct NDISUIO_QUERY_BINDING
		{
			public uint BindingIndex;
			public uint DeviceNameOffset;
			public uint DeviceNameLength;
			public uint DeviceDescrOffset;
			public uint DeviceDescrLength;
		}
		internal struct NDIS_802_11_SSID
		{
			[StructLength]
			public uint SsidLength;
			public byte[] Ssid;
		}
		internal struct NDIS_802_11_CONFIGURATION_FH
		{
			private uint Length;
			private uint HopPattern;
			private uint HopSet;
			private uint DwellTime;
		}
		internal struct NDIS_802_11_CONFIGURATION
		{
			private uint Length;
			private uint BeaconPeriod;
			private uint ATIMWindow;
			private uint DSConfig;
			[MarshalByValStruct]
			private NDIS_802_11_CONFIGURATION_FH FHConfig;
		}
		/// <summary>
		/// The 260-character name width also appears in NIC_STATISTICS and
		/// NDISUIO_DEVICE_NOTIFICATION; each is written separately, so changing one leaves the
		/// others unchanged.
		/// </summary>
		internal struct NDISUIO_QUERY_OID
		{
			public uint Oid;
			[MarshalByValString(260)]
			public string ptcDeviceName;
			public byte[] Data;
		}
		/// <summary>
		/// These two are instance fields, unlike the rest of the class. Because the constructor is
		/// private, they can be reached only through an instance created inside this class.
		/// </summary>
		public byte[] NDIS_802_11_MAC_ADDRESS = new byte[6];
		internal int NDIS_802_11_RSSI = 0;

		/// <summary>
		/// The Oid field of NDISUIO_QUERY_OID is a uint, while these constants are int. Every OID
		/// here is below 0x80000000, so converting it to uint keeps the same bits.
		/// </summary>
		public const int OID_802_11_BSSID = 0x0d010101;
		public const int OID_802_11_SSID = 0x0d010102;
		public const int OID_802_11_NETWORK_TYPES_SUPPORTED = 0x0d010203;
		public const int OID_802_11_NETWORK_TYPE_IN_USE = 0x0d010204;
		public const int OID_802_11_TX_POWER_LEVEL = 0x0d010205;
		public const int OID_802_11_RSSI = 0x0d010206;
		public const int OID_802_11_RSSI_TRIGGER = 0x0d010207;
		public const int OID_802_11_INFRASTRUCTURE_MODE = 0x0d010108;
		public const int OID_802_11_FRAGMENTATION_THRESHOLD = 0x0d010209;
		public const int OID_802_11_RTS_THRESHOLD = 0x0d01020A;
		public const int OID_802_11_NUMBER_OF_ANTENNAS = 0x0d01020B;
		public const int OID_802_11_RX_ANTENNA_SELECTED = 0x0d01020C;
		public const int OID_802_11_TX_ANTENNA_SELECTED = 0x0d01020D;
		public const int OID_802_11_SUPPORTED_RATES = 0x0d01020E;
		public const int OID_802_11_DESIRED_RATES = 0x0d010210;
		public const int OID_802_11_CONFIGURATION = 0x0d010211;
		public const int OID_802_11_STATISTICS = 0x0d020212;
		public const int OID_802_11_ADD_WEP = 0x0d010113;
		public const int OID_802_11_REMOVE_WEP = 0x0d010114;
		public const int OID_802_11_DISASSOCIATE = 0x0d010115;
		public const int OID_802_11_POWER_MODE = 0x0d010216;
		public const int OID_802_11_BSSID_LIST = 0x0d010217;
		public const int OID_802_11_AUTHENTICATION_MODE = 0x0d010118;
		public const int OID_802_11_PRIVACY_FILTER = 0x0d010119;
		public const int OID_802_11_BSSID_LIST_SCAN = 0x0d01011A;
		public const int OID_802_11_WEP_STATUS = 0x0d01011B;
		public const int OID_802_11_RELOAD_DEFAULTS = 0x0d01011C;

		#endregion

		#region General and 802.3 OID Constants

		public const int OID_GEN_SUPPORTED_LIST = 0x00010101;
		public const int OID_GEN_HARDWARE_STATUS = 0x00010102;
		public const int OID_GEN_MEDIA_SUPPORTED = 0x00010103;
		public const int OID_GEN_MEDIA_IN_USE = 0x00010104;
		public const int OID_GEN_MAXIMUM_LOOKAHEAD = 0x00010105;
		public const int OID_GEN_MAXIMUM_FRAME_SIZE = 0x00010106;
		public const int OID_GEN_LINK_SPEED = 0x00010107;
		public const int OID_GEN_TRANSMIT_BUFFER_SPACE = 0x00010108;
		public const int OID_GEN_RECEIVE_BUFFER_SPACE = 0x00010109;
		public const int OID_GEN_TRANSMIT_BLOCK_SIZE = 0x0001010A;
		public const int OID_GEN_RECEIVE_BLOCK_SIZE = 0x0001010B;
		public const int OID_GEN_VENDOR_ID = 0x0001010C;
		public const int OID_GEN_VENDOR_DESCRIPTION = 0x0001010D;
		public const int OID_GEN_CURRENT_PACKET_FILTER = 0x0001010E;
		public const int OID_GEN_CURRENT_LOOKAHEAD = 0x0001010F;
		public const int OID_GEN_DRIVER_VERSION = 0x00010110;
		public const int OID_GEN_MAXIMUM_TOTAL_SIZE = 0x00010111;
		public const int OID_GEN_PROTOCOL_OPTIONS = 0x00010112;
		public const int OID_GEN_MAC_OPTIONS = 0x00010113;
		public const int OID_GEN_MEDIA_CONNECT_STATUS = 0x00010114;
		public const int OID_GEN_MAXIMUM_SEND_PACKETS = 0x00010115;
		public const int OID_GEN_VENDOR_DRIVER_VERSION = 0x00010116;
		public const int OID_GEN_SUPPORTED_GUIDS = 0x00010117;
		public const int OID_GEN_NETWORK_LAYER_ADDRESSES = 0x00010118;
		public const int OID_GEN_TRANSPORT_HEADER_OFFSET = 0x00010119;
		public const int OID_GEN_MACHINE_NAME = 0x0001021A;
		public const int OID_GEN_RNDIS_CONFIG_PARAMETER = 0x0001021B;
		public const int OID_GEN_VLAN_ID = 0x0001021C;

		public const int OID_802_3_PERMANENT_ADDRESS = 0x01010101;
		public const int OID_802_3_CURRENT_ADDRESS = 0x01010102;
		public const int OID_802_3_MULTICAST_LIST = 0x01010103;
		public const int OID_802_3_MAXIMUM_LIST_SIZE = 0x01010104;
		public const int OID_802_3_MAC_OPTIONS = 0x01010105;

		public const int NDIS_802_3_MAC_OPTION_PRIORITY = 0x00000001;

		public const int OID_802_3_RCV_ERROR_ALIGNMENT = 0x01020101;
		public const int OID_802_3_XMIT_ONE_COLLISION = 0x01020102;
		public const int OID_802_3_XMIT_MORE_COLLISIONS = 0x01020103;
		public const int OID_802_3_XMIT_DEFERRED = 0x01020201;
		public const int OID_802_3_XMIT_MAX_COLLISIONS = 0x01020202;
		public const int OID_802_3_RCV_OVERRUN = 0x01020203;
		public const int OID_802_3_XMIT_UNDERRUN = 0x01020204;
		public const int OID_802_3_XMIT_HEARTBEAT_FAILURE = 0x01020205;
		public const int OID_802_3_XMIT_TIMES_CRS_LOST = 0x01020206;
		public const int OID_802_3_XMIT_LATE_COLLISIONS = 0x01020207;

		public const int OID_GEN_XMIT_OK = 0x00020101;
		public const int OID_GEN_RCV_OK = 0x00020102;
		public const int OID_GEN_XMIT_ERROR = 0x00020103;
		public const int OID_GEN_RCV_ERROR = 0x00020104;
		public const int OID_GEN_RCV_NO_BUFFER = 0x00020105;

		#endregion

		#region NDISUIO_SCARD Constants
		//SCARD Variables
		internal const string PCMCIA_DEVICE_NAME = "PCM1:";
		internal const string SDMMC_DEVICE_NAME = "SDC1:";

		/// <summary>
		/// The slots are separate bits, so both enabled together is 0x0003; the enum has no Flags
		/// attribute, so the combined value has no named member.
		/// </summary>
		internal enum SlotFlags
		{
			Slot0Enabled = 0x0001,
			Slot1Enabled = 0x0002
		}

		/// <summary>
		/// These are static readonly, and static field initializers run in textual order, so they
		/// must stay above the IOCTL fields that read them; moved below, those fields would read 0
		/// when built.
		/// </summary>
		internal static readonly int TEK_CTL_CODE_FILE_DEVICE_PCMCIA = 0x8004;
		internal static readonly int TEK_CTL_CODE_FILE_DEVICE_SDMMC = 0x8008;

		/// <summary>
		/// Each code is computed once, when the type is initialized, by passing
		/// Utility.Win32.CtlCode a device code, a function number and two further arguments. The
		/// PCMCIA codes pass 3 as the third argument, while the SDMMC codes pass 0 for both of the
		/// last two.
		/// </summary>
		internal static readonly int IOCTL_PCMCIA_GET_SLOT_ENABLED_STATE = Utility.Win32.CtlCode(TEK_CTL_CODE_FILE_DEVICE_PCMCIA, 2304, 3, 0);
		internal static readonly int IOCTL_PCMCIA_SET_SLOT_ENABLED = Utility.Win32.CtlCode(TEK_CTL_CODE_FILE_DEVICE_PCMCIA, 2305, 3, 0);
		internal static readonly int IOCTL_PCMCIA_SET_SLOT_DISABLED = Utility.Win32.CtlCode(TEK_CTL_CODE_FILE_DEVICE_PCMCIA, 2306, 3, 0);
		internal static readonly int SDMMC_POWER_IOCTL_SET_SOCKET_ENABLE = Utility.Win32.CtlCode(TEK_CTL_CODE_FILE_DEVICE_SDMMC, 2048, 0, 0);
		internal static readonly int SDMMC_POWER_IOCTL_GET_SOCKET_ENABLE = Utility.Win32.CtlCode(TEK_CTL_CODE_FILE_DEVICE_SDMMC, 2049, 0, 0);

		/// <summary>
		/// Combines the read and write rights into one value, so open calls can pass a single
		/// argument.
		/// </summary>
		internal static readonly Utility.Win32.ACCESS_RIGHTS ReadWriteAccess = Utility.Win32.ACCESS_RIGHTS.GENERIC_READ | Utility.Win32.ACCESS_RIGHTS.GENERIC_WRITE;

		internal static readonly Utility.Win32.CREATION_DISPOSITION OpenExisting = Utility.Win32.CREATION_DISPOSITION.OPEN_EXISTING;

		#endregion

		/// <summary>
		/// Private Constructor for Class Win32
		/// </summary>
		private Win32()
		{
		}

		#region NDISUIO Structures

		/// <summary>
		/// This is a class rather than a struct, so each instance is a reference type. Its field
		/// initializers reset every counter to zero on construction. Because the layout is
		/// sequential, changing a field between uint and ulong, or reordering fields, shifts every
		/// field after it.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		internal class NIC_STATISTICS
		{
			[StructLength]
			public uint Size = 0;

			[MarshalByValString(260)]
			public string ptcDeviceName = null;
			public uint DeviceState = 0;
			public uint MediaType = 0;
			public uint MediaState = 0;
			public uint PhysicalMediaType = 0;
			public uint LinkSpeed = 0;
			public ulong PacketsSent = 0;

			public ulong PacketsReceived = 0;
			public uint InitTime = 0;
			public uint ConnectTime = 0;
			public ulong BytesSent = 0;
			public ulong BytesReceived = 0;

			public ulong DirectedBytesReceived = 0;
			public ulong DirectedPacketsReceived = 0;
			public uint PacketsReceiveErrors = 0;
			public uint PacketsSendErrors = 0;
			public uint ResetCount = 0;
			public uint MediaSenseConnectCount = 0;
			public uint MediaSenseDisconnectCount = 0;
		};

		#endregion

		#region Notification

		/// <summary>
		/// Each new instance allocates its own 260-byte status buffer. uiStatusBufferSize starts at
		/// 0 and is not tied to the array's length.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		internal class NDISUIO_DEVICE_NOTIFICATION
		{
			public int dwNotificationType = 0;
			[MarshalByValString(260)]
			public string ptcDeviceName = null;
			[MarshalByValStruct]
			public byte[] pvStatusBuffer = new byte[260];
			public uint uiStatusBufferSize = 0;
		}

		#endregion

		#region External Peripherals Structures

		[StructLayout(LayoutKind.Sequential)]
		internal class OtherPeripheralDevice
		{
			[MarshalByValString(MaxOtherPeripheralNameLen + 1)]
			public string Name = null;
			[MarshalByValString(MaxOtherPeripheralDescLen + 1)]
			public string Description = null;
		}
		#endregion

		#region Notifiction structures

		/// <summary>
		/// Both fields start empty: the queue handle is IntPtr.Zero and the mask has no
		/// notification bits set until a caller assigns them.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		internal class NDISUIO_REQUEST_NOTIFICATION
		{
			public IntPtr hMsgQueue = IntPtr.Zero;
			public uint dwNotificationTypes = 0;
		}

		#endregion
	}
}
