/*
 * Pins down Marshalling's byte layout, which the interop structs rely on. Fields are packed in
 * declaration order with no alignment gaps, strings are fixed-width UTF-16, nested structs are
 * inline, and arrays are element after element. Each case writes bytes with StructToByte and
 * checks offsets, then reads them back with ByteToStruct.
 */
using System;
using System.Linq;
using System.Text;
using IxroVex.Peripherals;
using IxroVex.Runtime.InteropServices;
using IxroVex.WWAN;
using Xunit;

public class MarshallingTests
{
  /// <summary>
  /// Sizeof and the length StructToByte actually writes must both equal the fixed layout size; for
  /// example, WWAN_SIGNAL_STATE is four uints, 4 × 4 = 16 bytes.
  /// </summary>
  [Theory]
  [InlineData(typeof(RequestParametersInternal), 8)]
  [InlineData(typeof(DeviceCapsInternal), 224)]
  [InlineData(typeof(ReadyStateInternal), 144)]
  [InlineData(typeof(RegProviderInternal), 72)]
  [InlineData(typeof(RegistrationInternal), 80)]
  [InlineData(typeof(SetPinInternal), 136)]
  [InlineData(typeof(SmsConfigInternal), 74)]
  [InlineData(typeof(SmsReadRequestInternal), 8)]
  [InlineData(typeof(SmsReadResultInternal), 104)]
  [InlineData(typeof(SmsSendRequestInternal), 88)]
  [InlineData(typeof(ContextInternal), 204)]
  [InlineData(typeof(MailboxCapsInternal), 12)]
  [InlineData(typeof(WWAN_SIGNAL_STATE), 16)]
  [InlineData(typeof(WWAN_SMS_TIMESTAMP), 14)]
  public void SizesFollowTheLayout(Type type, int size)
  {
    // A default instance, with its strings left null, must still marshal to the full size.
    object structure = Activator.CreateInstance(type);
    Assert.Equal(size, Marshalling.Sizeof(structure));
    Assert.Equal(size, Marshalling.StructToByte(structure).Length);
  }

  [Fact]
  public void StringsArePaddedWithNulAndCutAtTheirLength()
  {
    // NewPin is longer than its slot, so it checks truncation; Pin is shorter, so it checks
    // padding.
    var pin = new SetPinInternal { PinAction = 2, Pin = "12", NewPin = new string('x', 40) };
    byte[] bytes = Marshalling.StructToByte(pin);

    // PinAction is a little-endian uint in the first four bytes; bytes 4 to 7 are not checked
    // here.
    Assert.Equal(new byte[] { 2, 0, 0, 0 }, bytes.Take(4));
    // Pin fills 64 bytes from offset 8: "12" takes 4 bytes and 60 nul bytes follow.
    Assert.Equal(Encoding.Unicode.GetBytes("12").Concat(new byte[60]), bytes.Skip(8).Take(64));
    // NewPin starts at 72 and keeps only 32 of its 40 characters (64 bytes), giving 4 + 4 + 64 +
    // 64 = 136 bytes in total.
    Assert.Equal(Encoding.Unicode.GetBytes(new string('x', 32)), bytes.Skip(72));
    var back = (SetPinInternal)Marshalling.ByteToStruct(bytes, typeof(SetPinInternal));
    Assert.Equal("12", back.Pin);
    Assert.Equal(new string('x', 32), back.NewPin);
  }

  [Fact]
  public void NestedStructsAreInlineAndRoundTrip()
  {
    var result = new SmsReadResultInternal { ReadDcs = 7, Address = "+4912", MsgSize = 9 };
    result.Location.MessageIndex = 3;
    result.Timestamp.Year = 2024;
    result.Timestamp.TimeZone = -4;
    byte[] bytes = Marshalling.StructToByte(result);

    // Location is inline at offset 0, with MessageIndex at 2. ReadDcs follows at 4, the
    // timestamp's Year at 8 and TimeZone at 20, and the address at 24.
    Assert.Equal(3, BitConverter.ToInt16(bytes, 2));
    Assert.Equal(7u, BitConverter.ToUInt32(bytes, 4));
    Assert.Equal(2024, BitConverter.ToInt16(bytes, 8));
    Assert.Equal(-4, BitConverter.ToInt16(bytes, 20));
    Assert.Equal("+4912", Encoding.Unicode.GetString(bytes, 24, 10));
    // MsgSize sits at offset 92, after the fixed-width address slot.
    Assert.Equal(9u, BitConverter.ToUInt32(bytes, 92));
    var back = (SmsReadResultInternal)Marshalling.ByteToStruct(bytes, typeof(SmsReadResultInternal));
    Assert.Equal(bytes, Marshalling.StructToByte(back));
    Assert.Equal("+4912", back.Address);
    Assert.Equal(-4, back.Timestamp.TimeZone);
  }

  [Fact]
  public void StructLengthReceivesTheWholeSizeOfAClass()
  {
    // StructLength is checked through NIC_STATISTICS, whose first uint must hold the struct's full
    // marshalled size of 620.
    var notification = new Win32.NDISUIO_DEVICE_NOTIFICATION { ptcDeviceName = "UIO1:", uiStatusBufferSize = 5 };
    // The last checked buffer byte, index 259, shows the whole inline array is written and read
    // back.
    notification.pvStatusBuffer[259] = 0xAB;
    byte[] statistics = Marshalling.StructToByte(new Win32.NIC_STATISTICS { LinkSpeed = 1 });
    byte[] bytes = Marshalling.StructToByte(notification);

    Assert.Equal(620, statistics.Length);
    Assert.Equal(620u, BitConverter.ToUInt32(statistics, 0));
    Assert.Equal(788, bytes.Length);
    var back = (Win32.NDISUIO_DEVICE_NOTIFICATION)Marshalling.ByteToStruct(bytes, typeof(Win32.NDISUIO_DEVICE_NOTIFICATION));
    Assert.Equal(0xAB, back.pvStatusBuffer[259]);
    Assert.Equal(5u, back.uiStatusBufferSize);
    Assert.Equal("UIO1:", back.ptcDeviceName);
  }

  /// <summary>
  /// The fields have mixed sizes and no natural alignment, so any padding Marshalling added would
  /// change the offsets checked below.
  /// </summary>
  struct Mixed
  {
    public byte B;
    public WwanResult R;
    public IntPtr P;
    public long L;
    public sbyte S;
  }

  [Fact]
  public void EnumsTakeTheirUnderlyingSizeAndIntPtrEightBytes()
  {
    var mixed = new Mixed { B = 1, R = WwanResult.NoSim, P = new IntPtr(-2), L = long.MinValue, S = -1 };
    byte[] bytes = Marshalling.StructToByte(mixed);

    // B takes byte 0 and the enum starts right at byte 1 with no gap, written as its underlying
    // 4-byte value (NoSim is 3).
    Assert.Equal(new byte[] { 1, 3, 0, 0, 0 }, bytes.Take(5));
    // 1 + 4 + 8 + 8 + 1 = 22, so IntPtr takes 8 bytes whatever the process's pointer size.
    Assert.Equal(22, bytes.Length);
    Assert.Equal(mixed, (Mixed)Marshalling.ByteToStruct(bytes, typeof(Mixed)));
  }

  [Fact]
  public void ArraysConcatenateAndReadBackOnlyWholeElements()
  {
    var contexts = new[]
    {
      new ContextInternal { ProviderId = 1, AccessString = "apn.one", UserName = "", Password = "pw" },
      new ContextInternal { ProviderId = 2, AccessString = "", UserName = "user", Password = "" }
    };
    byte[] bytes = Marshalling.StructArrayToByte(contexts, typeof(ContextInternal));

    // Two elements of 204 bytes make 408, and the second element's ProviderId starts at offset
    // 204.
    Assert.Equal(408, bytes.Length);
    Assert.Equal(2u, BitConverter.ToUInt32(bytes, 204));
    Assert.Equal(contexts, (ContextInternal[])Marshalling.ByteToStructArray(bytes, typeof(ContextInternal)));
    // 256 bytes hold 21 whole 12-byte elements (252 bytes); the 4 bytes left over are dropped.
    Assert.Equal(21, ((MailboxCapsInternal[])Marshalling.ByteToStructArray(new byte[256], typeof(MailboxCapsInternal))).Length);
  }
}
