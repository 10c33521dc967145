/*
 * Stand-in for the WWAN modem SDK (PtxPinvokeSdk.dll, and PtxSdkCommon.dll for wwan_GetSIMID):
 * a plain in-memory modem behind the functions IxroVex's WirelessWAN imports. Built into
 * libPtxPinvokeSdk.so; libPtxSdkCommon.so is a link to the same library.
 *
 * Structs arrive as byte buffers in IxroVex's Marshalling layout: little-endian, no padding,
 * a MarshalByValString(n) is n UTF-16 code units NUL-padded. Every call but InitializeNative
 * returns NotInitialized before Initialize and after Shutdown. Request calls write the result
 * code back into the request parameters (offset 4). Initialize powers the modem up afresh:
 * PIN "1234" enabled with 3 attempts, not registered, empty mailboxes. Indications are never
 * posted (Mono has no PostMessage); the listener's window handle is only kept.
 */
#include <stdint.h>
#include <string.h>
#include <time.h>

/* WwanRequestStatus */
enum { ST_SUCCESS = 0, ST_NOT_INITIALIZED = 2 };
/* WwanResult */
enum {
	R_SUCCESS = 0, R_FAILURE = 2, R_PUK_LOCKED = 9, R_WRONG_PASSWORD = 14, R_REGISTRATION_DENIED = 16,
	R_INVALID_MAILBOX_INDEX = 256, R_INVALID_MESSAGE_INDEX = 257, R_MESSAGE_TOO_LONG = 264
};

#pragma pack(push, 1)
typedef struct { int32_t hWaitForAsyncCompletion; uint32_t resultCode; } RequestParameters;
typedef struct {
	uint32_t DeviceType, CellularClass, VoiceClass, SimClass, DataClass;
	uint16_t Manufacturer[32], Model[32], FirmwareInfo[32];
	uint32_t MaxActivatedContexts, reserved1, reserved2;
} DeviceCaps;
typedef struct {
	uint32_t State;
	uint16_t Imsi[32], Imei[32];
	uint32_t IsdnCount, IsdnListSize, IsdnListOffset;
} ReadyState;
typedef struct { uint32_t PinType, PinFormat, PinLengthMin, PinLengthMax, AttemptsRemaining; } PinState;
typedef struct { uint32_t PinAction, PinType; uint16_t Pin[32], NewPin[32]; } SetPin;
typedef struct { uint32_t ProviderId, State; uint16_t Name[32]; } Provider;
typedef struct { uint32_t ProviderCount, ProviderListSize, ProviderListOffset; } ProviderList;
typedef struct { uint32_t RegisterMode, RegisterState; Provider Provider; } Registration;
typedef struct { uint32_t AttachState, DataClass; } PacketService;
typedef struct { uint32_t ContextCount, ContextListSize, ContextListOffset; } ContextList;
typedef struct {
	uint32_t ProviderId, ActivationState;
	uint16_t AccessString[32];
	uint32_t AuthenticationType;
	uint16_t UserName[32], Password[32];
} Context;
typedef struct { uint32_t SupportedDcs, MailboxCount, MailboxListSize, MailboxListOffset; } SmsCaps;
typedef struct { uint32_t MailboxCaps, CurrentMessages, MaxMessages; } MailboxCaps;
typedef struct { int16_t MailboxIndex, MessageIndex; } SmsLocation;
typedef struct { int16_t Year, Month, Day, Hour, Minute, Second, TimeZone; } SmsTimestamp;
typedef struct { SmsLocation Location; uint32_t RequestDcs; } SmsReadRequest;
typedef struct {
	SmsLocation Location;
	uint32_t ReadDcs;
	SmsTimestamp Timestamp;
	int16_t notUsed;
	uint16_t Address[32];
	uint32_t MsgFlags, MsgSize, MsgOffset, Priority;
} SmsReadResult;
typedef struct {
	SmsLocation Location;
	uint32_t Priority, SendDcs;
	uint16_t Address[32];
	uint32_t SendFlags, MsgSize, MsgOffset;
} SmsSendRequest;
typedef struct { uint16_t SmscAddress[32]; uint32_t ConfigFlags, ValiditySeconds; uint8_t EncodedPid, EncodedDcs; } SmsConfig;
typedef struct { uint32_t Rssi, ErrorRate, RssiInterval, RssiThreshold; } SignalState;
#pragma pack(pop)

#define PIN_ATTEMPTS 3
#define PROVIDERS 3
#define MAX_CONTEXTS 4
#define MAILBOXES 2
#define MAILBOX_SLOTS 10
#define MSG_MAX 576              /* ReadSms hands native a 576-byte message buffer */
#define DATA_CLASSES 0x0000000F  /* GPRS | EGPRS | UMTS | HSDPA */

typedef struct { int used; SmsReadResult header; uint8_t data[MSG_MAX]; } StoredSms;

static const struct { uint32_t id, state; const char *name; } providers[PROVIDERS] = {
	{ 1001, 3, "Home Net" },      /* Preferred: the home provider */
	{ 1002, 2, "Roaming Net" },   /* Available */
	{ 1003, 1, "Barred Net" },    /* Forbidden */
};
static const uint32_t mailbox_caps[MAILBOXES] = { 0x3, 0x5 };  /* SIM | WRITABLE, MODEM | WRITABLE */

static struct {
	int initialized;
	uint32_t access_flags;
	void *listener;
	int indications;
	char pin[33];
	int pin_enabled, pin_entered;
	uint32_t attempts;
	uint32_t register_mode;
	int provider;                 /* index into providers, -1 when not registered */
	SignalState signal;
	uint32_t context_count;
	Context contexts[MAX_CONTEXTS];
	SmsConfig sms_config;
	StoredSms sms[MAILBOXES][MAILBOX_SLOTS];
} m;

static void put_str(uint16_t *dst, const char *s)
{
	int i;
	for (i = 0; i < 32; i++)
		dst[i] = *s ? (uint16_t)(unsigned char)*s++ : 0;
}

/* The UTF-16 field as ASCII (the stand-in's PINs are plain digits). */
static void get_str(char *dst, const uint16_t *src)
{
	int i;
	for (i = 0; i < 32 && src[i]; i++)
		dst[i] = (char)src[i];
	dst[i] = 0;
}

static void put_provider(Provider *p, int index)
{
	memset(p, 0, sizeof *p);
	if (index < 0)
		return;
	p->ProviderId = providers[index].id;
	p->State = index == m.provider ? 4 : providers[index].state;  /* Current once registered */
	put_str(p->Name, providers[index].name);
}

static uint32_t result(void *request, uint32_t code)
{
	((RequestParameters *)request)->resultCode = code;
	return ST_SUCCESS;
}

uint32_t InitializeNative(void)
{
	memset(&m, 0, sizeof m);
	m.initialized = 1;
	m.access_flags = 0x7;
	strcpy(m.pin, "1234");
	m.pin_enabled = 1;
	m.attempts = PIN_ATTEMPTS;
	m.provider = -1;
	put_str(m.sms_config.SmscAddress, "+15550100");
	return ST_SUCCESS;
}

uint32_t ShutdownNative(void)
{
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	m.initialized = 0;
	return ST_SUCCESS;
}

uint32_t GetCurrentAccessFlagsNative(uint32_t *flags)
{
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	*flags = m.access_flags;
	return ST_SUCCESS;
}

uint32_t SetCurrentAccessFlagsNative(uint32_t flags)
{
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	m.access_flags = flags;
	return ST_SUCCESS;
}

void SetIndicationsListenerNative(void *window)
{
	m.listener = window;
}

void SetIndicationsStateNative(int32_t enable)
{
	m.indications = enable;
}

uint32_t GetDeviceCapsNative(DeviceCaps *caps)
{
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	memset(caps, 0, sizeof *caps);
	caps->DeviceType = 1;      /* Local */
	caps->CellularClass = 1;   /* Gsm */
	caps->VoiceClass = 2;      /* SeparateVoiceData */
	caps->SimClass = 2;        /* SimSupported */
	caps->DataClass = DATA_CLASSES;
	put_str(caps->Manufacturer, "Stand-in");
	put_str(caps->Model, "WWAN modem stand-in");
	put_str(caps->FirmwareInfo, "1.0");
	caps->MaxActivatedContexts = 1;
	return ST_SUCCESS;
}

uint32_t GetReadyStateNative(RequestParameters *request, ReadyState *ready, uint8_t *isdns)
{
	static const char isdn_list[] = "+15550101\t+15550102";
	uint32_t i, n = sizeof isdn_list - 1;
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	if (n * 2 > ready->IsdnListSize)
		n = ready->IsdnListSize / 2;
	for (i = 0; i < n; i++) {
		isdns[2 * i] = (uint8_t)isdn_list[i];
		isdns[2 * i + 1] = 0;
	}
	ready->State = 0x0C;  /* SMSSTORE | INITIALIZED */
	put_str(ready->Imsi, "001010123456789");
	put_str(ready->Imei, "490154203237518");
	ready->IsdnCount = 2;
	ready->IsdnListSize = n * 2;
	ready->IsdnListOffset = 0;
	return result(request, R_SUCCESS);
}

uint32_t wwan_GetSIMID(RequestParameters *request, char *id, int32_t size)
{
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	if (size > 0) {
		strncpy(id, "8901010123456789012", size - 1);
		id[size - 1] = 0;
	}
	return result(request, R_SUCCESS);
}

uint32_t GetPinStateNative(RequestParameters *request, PinState *state)
{
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	if (m.attempts == 0)
		state->PinType = 4;                                     /* Puk */
	else
		state->PinType = m.pin_enabled && !m.pin_entered ? 3 : 1; /* Pin : None */
	state->PinFormat = 1;  /* Numeric */
	state->PinLengthMin = 4;
	state->PinLengthMax = 8;
	state->AttemptsRemaining = m.attempts;
	return result(request, R_SUCCESS);
}

/* Send enters the PIN, Enable and Disable switch the PIN request on and off, Change replaces
 * the PIN; each needs the current PIN, and a wrong one costs an attempt. */
uint32_t SetPinNative(RequestParameters *request, SetPin *set)
{
	char pin[33];
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	if (set->PinAction < 1 || set->PinAction > 4)
		return result(request, R_FAILURE);
	if (m.attempts == 0)
		return result(request, R_PUK_LOCKED);
	get_str(pin, set->Pin);
	if (strcmp(pin, m.pin) != 0) {
		m.attempts--;
		return result(request, R_WRONG_PASSWORD);
	}
	m.attempts = PIN_ATTEMPTS;
	switch (set->PinAction) {
	case 1: m.pin_entered = 1; break;
	case 2: m.pin_enabled = 1; break;
	case 3: m.pin_enabled = 0; break;
	case 4: get_str(m.pin, set->NewPin); break;
	}
	return result(request, R_SUCCESS);
}

uint32_t GetAvailableNetworksNative(RequestParameters *request, ProviderList *list, Provider *entries)
{
	uint32_t i, n = PROVIDERS;
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	if (n > list->ProviderListSize / sizeof(Provider))
		n = list->ProviderListSize / sizeof(Provider);
	for (i = 0; i < n; i++)
		put_provider(&entries[i], i);
	list->ProviderCount = n;
	list->ProviderListSize = n * sizeof(Provider);
	list->ProviderListOffset = 0;
	return result(request, R_SUCCESS);
}

uint32_t GetRegisterStateNative(RequestParameters *request, Registration *reg)
{
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	reg->RegisterMode = m.register_mode;
	reg->RegisterState = m.provider < 0 ? 1 : m.provider == 0 ? 3 : 4;  /* Deregistered, Home, Roaming */
	put_provider(&reg->Provider, m.provider);
	return result(request, R_SUCCESS);
}

/* Automatic and Reregister register on the home provider, Manual on the given provider
 * (RegistrationDenied if it is unknown or forbidden), any other mode deregisters. */
uint32_t SetRegisterStateNative(RequestParameters *request, Registration *reg)
{
	int i, provider = -1;
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	switch (reg->RegisterMode) {
	case 1: case 2:
		provider = 0;
		break;
	case 3:
		for (i = 0; i < PROVIDERS; i++)
			if (providers[i].id == reg->Provider.ProviderId)
				provider = i;
		if (provider < 0 || providers[provider].state == 1)
			return result(request, R_REGISTRATION_DENIED);
		break;
	}
	m.register_mode = reg->RegisterMode;
	m.provider = provider;
	return result(request, R_SUCCESS);
}

uint32_t GetPacketServiceNative(RequestParameters *request, PacketService *service)
{
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	service->AttachState = m.provider < 0 ? 1 : 3;  /* Detached : Attached */
	service->DataClass = m.provider < 0 ? 0 : DATA_CLASSES;
	return result(request, R_SUCCESS);
}

uint32_t SetSignalSuggestionNative(RequestParameters *request, SignalState *signal)
{
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	m.signal = *signal;
	return result(request, R_SUCCESS);
}

uint32_t SetProvisionedContextsNative(RequestParameters *request, ContextList *list, Context *contexts)
{
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	if (list->ContextCount > MAX_CONTEXTS)
		return result(request, R_FAILURE);
	m.context_count = list->ContextCount;
	memcpy(m.contexts, contexts, list->ContextCount * sizeof(Context));
	return result(request, R_SUCCESS);
}

uint32_t GetSmsCapsNative(SmsCaps *caps, MailboxCaps *mailboxes)
{
	int i, j;
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	caps->SupportedDcs = 0x0E;  /* GSM_7BIT | ASCII_8BIT | UNICODE_16BIT */
	caps->MailboxCount = MAILBOXES;
	caps->MailboxListSize = MAILBOXES * sizeof(MailboxCaps);
	caps->MailboxListOffset = 0;
	for (i = 0; i < MAILBOXES; i++) {
		mailboxes[i].MailboxCaps = mailbox_caps[i];
		mailboxes[i].CurrentMessages = 0;
		for (j = 0; j < MAILBOX_SLOTS; j++)
			mailboxes[i].CurrentMessages += m.sms[i][j].used;
		mailboxes[i].MaxMessages = MAILBOX_SLOTS;
	}
	return ST_SUCCESS;
}

/* The stored message at the location, or NULL with the result code for a bad index. */
static StoredSms *find_sms(SmsLocation loc, uint32_t *code)
{
	if (loc.MailboxIndex < 0 || loc.MailboxIndex >= MAILBOXES) {
		*code = R_INVALID_MAILBOX_INDEX;
		return NULL;
	}
	if (loc.MessageIndex < 0 || loc.MessageIndex >= MAILBOX_SLOTS) {
		*code = R_INVALID_MESSAGE_INDEX;
		return NULL;
	}
	*code = R_SUCCESS;
	return &m.sms[loc.MailboxIndex][loc.MessageIndex];
}

/* Sending always succeeds; with the STORE flag the message is also kept at its location. */
uint32_t SendSmsNative(RequestParameters *request, SmsSendRequest *send, uint8_t *msg)
{
	StoredSms *sms;
	uint32_t code;
	time_t now;
	struct tm t;
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	if (send->MsgSize > MSG_MAX)
		return result(request, R_MESSAGE_TOO_LONG);
	if (!(send->SendFlags & 0x1))
		return result(request, R_SUCCESS);
	if (!(sms = find_sms(send->Location, &code)))
		return result(request, code);
	now = time(NULL);
	localtime_r(&now, &t);
	memset(sms, 0, sizeof *sms);
	sms->used = 1;
	sms->header.Location = send->Location;
	sms->header.ReadDcs = send->SendDcs;
	sms->header.Timestamp = (SmsTimestamp){ t.tm_year + 1900, t.tm_mon + 1, t.tm_mday, t.tm_hour, t.tm_min, t.tm_sec, 0 };
	memcpy(sms->header.Address, send->Address, sizeof sms->header.Address);
	sms->header.MsgFlags = 0xC;  /* ADDR_VALID | TIME_VALID */
	sms->header.MsgSize = send->MsgSize;
	sms->header.Priority = send->Priority;
	memcpy(sms->data, msg, send->MsgSize);
	return result(request, R_SUCCESS);
}

uint32_t ReadSmsNative(RequestParameters *request, SmsReadRequest *read, SmsReadResult *out, uint8_t *msg)
{
	StoredSms *sms;
	uint32_t code;
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	if (!(sms = find_sms(read->Location, &code)))
		return result(request, code);
	if (!sms->used)
		return result(request, R_INVALID_MESSAGE_INDEX);
	*out = sms->header;
	memcpy(msg, sms->data, sms->header.MsgSize);
	return result(request, R_SUCCESS);
}

uint32_t DeleteSmsNative(RequestParameters *request, SmsLocation *location)
{
	StoredSms *sms;
	uint32_t code;
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	if (!(sms = find_sms(*location, &code)))
		return result(request, code);
	if (!sms->used)
		return result(request, R_INVALID_MESSAGE_INDEX);
	sms->used = 0;
	return result(request, R_SUCCESS);
}

uint32_t GetSmsConfigurationNative(RequestParameters *request, SmsConfig *config)
{
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	*config = m.sms_config;
	return result(request, R_SUCCESS);
}

uint32_t SetSmsConfigurationNative(RequestParameters *request, SmsConfig *config)
{
	if (!m.initialized)
		return ST_NOT_INITIALIZED;
	m.sms_config = *config;
	return result(request, R_SUCCESS);
}
