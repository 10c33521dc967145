#region Namespaces

using System;

#endregion

namespace IxroVex.Serial
{
  #region Enumerations

  /// <summary>
  /// Enumeration of baud rates allowed for the serial port.
  /// </summary>
  public enum BaudRates
  {
    /// <summary>
    /// Sets the serial port to 110 bps.
    /// </summary>
    Baud110 = 110,

    /// <summary>
    /// Sets the serial port to 150 bps.
    /// </summary>
    Baud150 = 150,

    /// <summary>
    /// Sets the serial port to 300 bps.
    /// </summary>
    Baud300 = 300,

    /// <summary>
    /// Sets the serial port to 600 bps.
    /// </summary>
    Baud600 = 600,

    /// <summary>
    /// Sets the serial port to 2400 bps.
    /// </summary>
    Baud2400 = 2400,
    
    /// <summary>
    /// Sets the serial port to 4800 bps.
    /// </summary>
    Baud4800 = 4800,

    /// <summary>
    /// Sets the serial port to 9600 bps.
    /// </summary>
    Baud9600 = 9600,

    /// <summary>
    /// Sets the serial port to 14400 bps.
    /// </summary>
    Baud14400 = 14400,

    /// <summary>
    /// Sets the serial port to 19200 bps.
    /// </summary>
    Baud19200 = 19200,

    /// <summary>
    /// Sets the serial port to 38400 bps.
    /// </summary>
    Baud38400 = 38400,
    
    /// <summary>
    /// Sets the serial port to 57600 bps.
    /// </summary>
    Baud57600 = 57600,

    /// <summary>
    /// Sets the serial port to 115200 bps.
    /// </summary>
    Baud115200 = 115200,

    /// <summary>
    /// Sets the serial port to 128000 bps.
    /// </summary>
    Baud128000 = 128000,
    
    /// <summary>
    /// Sets the serial port to 256000 bps.
    /// </summary>
    Baud256000 = 256000
  }

  /// <summary>
  /// Enumeration of all byte sizes allowed for the serial port.
  /// </summary>
  public enum ByteSizes
  {
    /// <summary>
    /// Sets the serial port byte size to 7 bits.
    /// </summary>
    Bits7 = 7,

    /// <summary>
    /// Sets the serial port byte size to 8 bits.
    /// </summary>
    Bits8 = 8
  }

  /// <summary>
  /// Enumeration of all possible DTR control schemes.
  /// </summary>
  public enum DTRControls
  {
    /// <summary>
    /// Always disable the DTR line.
    /// </summary>
    Disable = 0,

    /// <summary>
    /// Always enable the DTR line.
    /// </summary>
    Enable = 1,

    /// <summary>
    /// Use DTR handshaking.
    /// </summary>
    Handshake = 2,
  }

  /// <summary>
  /// Enumeration of all possible serial port parities.
  /// </summary>
  public enum Parities
  {
    /// <summary>
    /// Serial port parity disabled.
    /// </summary>
    None = 0,

    /// <summary>
    /// odd parity.
    /// </summary>
    Odd = 1,

    /// <summary>
    /// even parity.
    /// </summary>
    Even = 2,

    /// <summary>
    /// Mark parity (hold a '1').
    /// </summary>
    Mark = 3,

    /// <summary>
    /// Space parity (hold a '0').
    /// </summary>
    Space = 4,
  }

  /// <summary>
  /// Identifies the port location.
  /// </summary>
  public enum PortLocation
  {
    /// <summary>
    /// The port is located on the device, for example, it is a native serial port.
    /// </summary>
    PortLocation_OnDevice = 0,

    /// <summary>
    /// The port is located on an external dock.
    /// </summary>
    PortLocation_OnDock = 1,

    /// <summary>
    /// The location of the port is unknown.
    /// </summary>
    PortLocation_Unknown = 2
  }

  /// <summary>
  /// Enumeration of all options for the port purge command.
  /// </summary>
  [Flags]
  public enum PurgeBuffers
  {
    /// <summary>
    /// Terminate pending reads.
    /// </summary>
    RXAbort = 0x2,

    /// <summary>
    /// Clear the receive buffer.
    /// </summary>
    RXClear = 0x8,

    /// <summary>
    /// Terminate pending writes.
    /// </summary>
    TxAbort = 0x1,

    /// <summary>
    /// Clear the transmit buffer.
    /// </summary>
    TxClear = 0x4
  }

  /// <summary>
  /// Enumeration of all possible RTS control schemes.
  /// </summary>
  public enum RTSControls
  {
    /// <summary>
    /// Always disable the RTS line.
    /// </summary>
    Disable = 0,

    /// <summary>
    /// Always enable the RTS line.
    /// </summary>
    Enable = 1,

    /// <summary>
    /// Use RTS handshaking.
    /// </summary>
    Handshake = 2,

    /// <summary>
    /// Use RTS toggle.
    /// </summary>
    Toggle = 3
  }

  /// <summary>
  /// Enumeration of all available read modes.
  /// </summary>
  public enum ReadMode
  {
    /// <summary>
    /// Read incoming characters in raw mode (useful when receiving binary data).
    /// </summary>
    Raw = 0,

    /// <summary>
    /// Read incoming characters until the first occurence of a new line character
    /// '\n' is detected.
    /// </summary>
    Line = 1
  }

  /// <summary>
  /// Enumeration of all available stop bit configurations.
  /// </summary>
  public enum StopBits
  {
    /// <summary>
    /// Configure the serial port for 1 stop bit.
    /// </summary>
    Bits1 = 0,

    /// <summary>
    /// Configure the serial port for 1.5 stop bits.
    /// </summary>
    Bits15 = 1,

    /// <summary>
    /// Configure the serial port for 2 stop bits.
    /// </summary>
    Bits2 = 2
  }

  #endregion
}
