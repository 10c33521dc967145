#region Namespaces

using System;
using System.Runtime.InteropServices;
using System.Text;

#endregion

namespace IxroVex.SystemPTX
{
  #region Nested Types

  /// <summary>
  /// Facts about the device the library runs on.
  /// </summary>
  public class SystemInformation
  {
    /// <summary>
    /// SystemParametersInfo action that returns the OEM information string of the device.
    /// </summary>
    private const uint SPI_GETOEMINFO = 258;

    /// <summary>
    /// The OEM information buffer holds 128 UTF-16 characters; uiParam gives its size in bytes.
    /// </summary>
    private const int OemInfoLength = 128;

    [DllImport("coredll.dll", CharSet = CharSet.Unicode)]
    private static extern int SystemParametersInfo(uint uiAction, uint uiParam,
      StringBuilder pvParam, uint fWinIni);

    private SystemInformation()
    {
    }

    /// <summary>
    /// Tells whether this is the maker's device: the OEM information the OS reports names the
    /// maker. Answers false when the OS call fails or does not exist.
    /// </summary>
    public static bool IsIxroVex()
    {
      StringBuilder oemInfo = new StringBuilder(OemInfoLength);
      try
      {
        if (SystemParametersInfo(SPI_GETOEMINFO, OemInfoLength * 2, oemInfo, 0) == 0)
          return false;
      }
      catch (DllNotFoundException)
      {
        return false;
      }
      catch (EntryPointNotFoundException)
      {
        return false;
      }
      return oemInfo.ToString().IndexOf("IxroVex", StringComparison.OrdinalIgnoreCase) >= 0;
    }
  }

  #endregion
}
