/*
 * Checks CtlCode against known codes: device type shifted 16 bits, access 14, function 2, method
 * lowest.
 */
using IxroVex.Utility;
using Xunit;

public class Win32Tests
{
  [Theory]
  [InlineData(0x12, 0x201, 0, 0, 0x120804)]
  [InlineData(7, 0x200, 0, 1, 0x74800)]
  [InlineData(0x8004, 2304, 3, 0, unchecked((int)0x80042403))]
  public void CtlCodePacksLikeWindows(int deviceType, int function, int method, int access, int code)
  {
    Assert.Equal(code, Win32.CtlCode(deviceType, function, method, access));
  }
}
