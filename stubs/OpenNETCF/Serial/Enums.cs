// Replacement for OpenNETCF.IO.Serial: the port settings enumerations GALBERA uses.

#region Namespaces

#endregion

namespace OpenNETCF.IO.Serial
{
  #region Enumerations

  /// <summary>
  /// Baud rates of a serial port; each value is the rate in bits per second.
  /// </summary>
  public enum BaudRates
  {
    CBR_110 = 110,
    CBR_300 = 300,
    CBR_600 = 600,
    CBR_1200 = 1200,
    CBR_2400 = 2400,
    CBR_4800 = 4800,
    CBR_9600 = 9600,
    CBR_14400 = 14400,
    CBR_19200 = 19200,
    CBR_38400 = 38400,
    CBR_57600 = 57600,
    CBR_115200 = 115200
  }

  /// <summary>
  /// Parity of a serial port; the values are those of System.IO.Ports.Parity.
  /// </summary>
  public enum Parity
  {
    None = 0,
    Odd = 1,
    Even = 2,
    Mark = 3,
    Space = 4
  }

  /// <summary>
  /// Stop bits of a serial port.
  /// </summary>
  public enum StopBits
  {
    One = 0,
    OnePointFive = 1,
    Two = 2
  }

  #endregion
}
