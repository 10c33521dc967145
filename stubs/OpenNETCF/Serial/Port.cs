// Replacement for OpenNETCF.IO.Serial's Port: "COMn:" is the device named by the environment
// variable COMn, else /dev/ttyS(n-1). It opens with System.IO.Ports.SerialPort; a pseudo-terminal,
// which Mono's SerialPort refuses, is opened as a plain file stream instead.

#region Namespaces

using System;
using System.IO;
using System.Runtime.InteropServices;

#endregion

namespace OpenNETCF.IO.Serial
{
  /// <summary>
  /// Line settings applied when a port opens.
  /// </summary>
  public class PortSettings
  {
    public BaudRates BaudRate { get; set; } = BaudRates.CBR_4800;
    public byte ByteSize { get; set; } = 8;
    public Parity Parity { get; set; } = Parity.None;
    public StopBits StopBits { get; set; } = StopBits.One;
  }

  /// <summary>
  /// A serial port that is polled: InBufferCount tells how many bytes wait, Input takes them.
  /// </summary>
  public class Port : IDisposable
  {
    #region Native

    /// <summary>
    /// Linux ioctl request giving the number of bytes waiting to be read.
    /// </summary>
    private const int FIONREAD = 0x541B;

    [DllImport("libc", SetLastError = true)]
    private static extern int ioctl(int fd, int request, out int count);

    #endregion

    private readonly string portName;
    private readonly object sync = new object();
    private System.IO.Ports.SerialPort serialPort;
    private Stream stream;
    private int fd;

    public Port(string portName)
    {
      this.portName = portName;
      Settings = new PortSettings();
    }

    public PortSettings Settings { get; }

    /// <summary>
    /// Opens the device with the current settings. Throws when the device cannot be opened.
    /// </summary>
    public void Open()
    {
      string name = portName.TrimEnd(':');
      string device = Environment.GetEnvironmentVariable(name) ?? "/dev/ttyS" + (int.Parse(name.Substring(3)) - 1);

      var port = new System.IO.Ports.SerialPort(device, (int)Settings.BaudRate, (System.IO.Ports.Parity)Settings.Parity,
        Settings.ByteSize, Settings.StopBits == StopBits.Two ? System.IO.Ports.StopBits.Two
        : Settings.StopBits == StopBits.OnePointFive ? System.IO.Ports.StopBits.OnePointFive : System.IO.Ports.StopBits.One);
      try
      {
        port.Open();
        serialPort = port;
        stream = port.BaseStream;
      }
      catch (Exception)
      {
        // A pseudo-terminal: read and written as a file, unbuffered so that FIONREAD counts
        // every byte not yet taken.
        var file = new FileStream(device, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1);
        fd = file.SafeFileHandle.DangerousGetHandle().ToInt32();
        stream = file;
      }
    }

    /// <summary>
    /// The number of received bytes waiting to be read.
    /// </summary>
    public int InBufferCount
    {
      get
      {
        lock (sync)
        {
          if (serialPort != null) return serialPort.BytesToRead;
          ioctl(fd, FIONREAD, out int count);
          return count;
        }
      }
    }

    /// <summary>
    /// Takes the bytes waiting to be read; empty when none wait.
    /// </summary>
    public byte[] Input
    {
      get
      {
        lock (sync)
        {
          var bytes = new byte[InBufferCount];
          int read = bytes.Length > 0 ? stream.Read(bytes, 0, bytes.Length) : 0;
          Array.Resize(ref bytes, read);
          return bytes;
        }
      }
    }

    /// <summary>
    /// Writes the bytes to the port.
    /// </summary>
    internal void Write(byte[] bytes)
    {
      lock (sync)
      {
        stream.Write(bytes, 0, bytes.Length);
        stream.Flush();
      }
    }

    public void Close()
    {
      lock (sync)
      {
        stream?.Close();
        serialPort?.Close();
        stream = null;
        serialPort = null;
      }
    }

    public void Dispose()
    {
      Close();
    }
  }
}
