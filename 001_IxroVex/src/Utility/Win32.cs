#region Namespaces

using System;

#endregion

namespace IxroVex.Utility
{
  #region Nested Types

  /// <summary>
  /// Win32 helpers for device IO control codes and file opening.
  /// </summary>
  internal class Win32
  {
    #region Nested Types

    /// <summary>
    /// Access rights passed when a device is opened; the bits combine.
    /// </summary>
    [Flags]
    internal enum ACCESS_RIGHTS : uint
    {
      GENERIC_WRITE = 0x40000000,
      GENERIC_READ = 0x80000000
    }

    /// <summary>
    /// What opening a file does when it exists or not.
    /// </summary>
    internal enum CREATION_DISPOSITION : uint
    {
      OPEN_EXISTING = 3
    }

    #endregion

    private Win32()
    {
    }

    /// <summary>
    /// Packs a control code as Windows' CTL_CODE does: device type in bits 16-31, access in
    /// bits 14-15, function in bits 2-13 and method in bits 0-1.
    /// </summary>
    internal static int CtlCode(int deviceType, int function, int method, int access)
    {
      return (deviceType << 16) | (access << 14) | (function << 2) | method;
    }
  }

  #endregion
}
