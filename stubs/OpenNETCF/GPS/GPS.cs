// Replacement for OpenNETCF.IO.Serial.GPS's GPS: reads NMEA 0183 sentences (GGA, RMC, GSA, GSV)
// from a Port on a background thread and raises events for them.

#region Namespaces

using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Threading;

#endregion

namespace OpenNETCF.IO.Serial.GPS
{
  /// <summary>
  /// A GPS receiver on a serial port. Events are raised on the reader thread, except those that
  /// Stop raises on its caller's thread: Stopping, and Stopped when the reader has already ended.
  /// </summary>
  public class GPS
  {
    /// <summary>
    /// Milliseconds without a good sentence after which the status is No_Signal again.
    /// </summary>
    private const int SignalTimeout = 3000;

    /// <summary>
    /// Milliseconds the reader sleeps when no bytes wait.
    /// </summary>
    private const int PollInterval = 50;

    private readonly object sync = new object();
    private bool running;
    private volatile bool stopRequested;
    private Port port;
    private volatile bool received;
    private volatile bool fix;
    private int lastSentenceTick;
    private Position position = new Position();
    private Movement movement = new Movement();
    private HashSet<int> activeIds = new HashSet<int>();
    private readonly List<Satellite> satellites = new List<Satellite>();

    #region Events

    public event GpsCommStateEventHandler GpsCommState;
    public event GpsSentenceEventHandler GpsSentence;
    public event PositionEventHandler Position;
    public event MovementEventHandler Movement;
    public event SatelliteEventHandler Satellite;
    public event ErrorEventHandler Error;
#pragma warning disable 67 // declared for its handlers; this replacement does no auto discovery
    public event GpsAutoDiscoveryEventHandler GpsAutoDiscovery;
#pragma warning restore 67

    #endregion

    public string ComPort { get; set; } = "COM1:";
    public BaudRates BaudRate { get; set; } = BaudRates.CBR_4800;
    public byte ByteSize { get; set; } = 8;
    public StopBits StopBits { get; set; } = StopBits.One;
    public Parity Parity { get; set; } = Parity.None;

    public StatusType GpsState
    {
      get
      {
        if (!received || Environment.TickCount - Volatile.Read(ref lastSentenceTick) > SignalTimeout) return StatusType.No_Signal;
        return fix ? StatusType.Normal : StatusType.No_Fix;
      }
    }

    /// <summary>
    /// Opens the port and reads it on a background thread. Raises GpsCommState Opening, then
    /// Running; a port that fails to open raises Error, then Stopped.
    /// </summary>
    public void Start()
    {
      lock (sync)
      {
        running = true;
        stopRequested = false;
      }
      new Thread(Read) { IsBackground = true }.Start();
    }

    /// <summary>
    /// Raises Stopping and tells the reader to end; the reader closes the port and raises
    /// Stopped. Does not wait for the reader, whose handlers may be waiting for this thread.
    /// </summary>
    public void Stop()
    {
      GpsCommState?.Invoke(this, new GpsCommStateEventArgs(States.Stopping));
      bool stopped;
      lock (sync)
      {
        stopRequested = true;
        stopped = !running;
      }
      if (stopped) GpsCommState?.Invoke(this, new GpsCommStateEventArgs(States.Stopped));
    }

    /// <summary>
    /// Writes the text and CR LF to the receiver; False when the port is not open.
    /// </summary>
    public bool SendGpsMessage(string text)
    {
      lock (sync)
      {
        if (port == null) return false;
        port.Write(Encoding.ASCII.GetBytes(text + "\r\n"));
        return true;
      }
    }

    private void Read()
    {
      GpsCommState?.Invoke(this, new GpsCommStateEventArgs(States.Opening));
      var p = new Port(ComPort);
      p.Settings.BaudRate = BaudRate;
      p.Settings.ByteSize = ByteSize;
      p.Settings.StopBits = StopBits;
      p.Settings.Parity = Parity;
      try
      {
        p.Open();
        lock (sync) port = p;
        GpsCommState?.Invoke(this, new GpsCommStateEventArgs(States.Running));

        var line = new StringBuilder();
        bool silenceReported = false;
        Volatile.Write(ref lastSentenceTick, Environment.TickCount);
        while (!stopRequested)
        {
          if (p.InBufferCount == 0)
          {
            // Silence: Position and Movement are raised once so that handlers see No_Signal.
            if (!silenceReported && GpsState == StatusType.No_Signal && Environment.TickCount - lastSentenceTick > SignalTimeout)
            {
              silenceReported = true;
              Position?.Invoke(this, position);
              Movement?.Invoke(this, movement);
            }
            Thread.Sleep(PollInterval);
            continue;
          }
          foreach (byte b in p.Input)
          {
            if (b != '\r' && b != '\n')
            {
              line.Append((char)b);
            }
            else if (line.Length > 0 && !stopRequested)
            {
              if (Parse(line.ToString())) silenceReported = false;
              line.Clear();
            }
          }
        }
      }
      catch (Exception ex)
      {
        Error?.Invoke(this, ex, ex.Message, "");
      }
      lock (sync)
      {
        port = null;
        running = false;
      }
      p.Close();
      GpsCommState?.Invoke(this, new GpsCommStateEventArgs(States.Stopped));
    }

    /// <summary>
    /// Handles one line; returns True for a sentence with a good checksum.
    /// </summary>
    private bool Parse(string line)
    {
      // Bytes before the $ are the tail of a sentence that began before the port opened.
      int start = line.IndexOf('$');
      if (start < 0) return false;
      line = line.Substring(start);
      int star = line.LastIndexOf('*');
      byte sum = 0;
      for (int i = 1; i < star; i++) sum ^= (byte)line[i];
      if (star < 0 || !string.Equals(line.Substring(star + 1).Trim(), sum.ToString("X2"), StringComparison.OrdinalIgnoreCase))
      {
        Error?.Invoke(this, new FormatException("NMEA checksum mismatch"), "Checksum error", line);
        return false;
      }

      received = true;
      Volatile.Write(ref lastSentenceTick, Environment.TickCount);
      GpsSentence?.Invoke(this, new GpsSentenceEventArgs(line));

      string[] f = line.Substring(1, star - 1).Split(',');
      switch (f[0].Length == 5 ? f[0].Substring(2) : f[0])
      {
        case "GGA":
          // time, lat, N/S, lon, E/W, quality, satellites, HDOP, altitude, M, ...
          fix = ToInt(f[6]) > 0;
          position = position.clone();
          if (f[2] != "") position.Latitude_Decimal = ToDegrees(f[2], f[3]);
          if (f[4] != "") position.Longitude_Decimal = ToDegrees(f[4], f[5]);
          if (f[9] != "") position.Altitude = ToDecimal(f[9]);
          Position?.Invoke(this, position);
          break;
        case "RMC":
          // time, status A/V, lat, N/S, lon, E/W, speed in knots, course, ...
          fix = f[2] == "A";
          movement = new Movement
          {
            SpeedMph = Math.Round(ToDecimal(f[7]) * 1.150779m, 2),
            Compass = (CompassDirection)((int)Math.Round(ToDecimal(f[8]) / 45m) % 8)
          };
          Movement?.Invoke(this, movement);
          break;
        case "GSA":
          // mode, fix type, 12 satellite IDs in use, PDOP, HDOP, VDOP
          var ids = new HashSet<int>();
          for (int i = 3; i < 15 && i < f.Length; i++)
          {
            if (f[i] != "") ids.Add(ToInt(f[i]));
          }
          activeIds = ids;
          break;
        case "GSV":
          // sentences in group, this sentence's number, satellites in view, then per
          // satellite: ID, elevation, azimuth, SNR
          if (ToInt(f[2]) == 1) satellites.Clear();
          for (int i = 4; i + 3 < f.Length; i += 4)
          {
            if (f[i] == "") continue;
            int id = ToInt(f[i]);
            satellites.Add(new Satellite { ID = id, SNR = ToInt(f[i + 3]), Active = activeIds.Contains(id) });
          }
          if (f[1] == f[2]) Satellite?.Invoke(this, satellites.ToArray());
          break;
      }
      return true;
    }

    /// <summary>
    /// NMEA ddmm.mmmm (or dddmm.mmmm) and hemisphere to decimal degrees, negative south and
    /// west, rounded to six places. For example 4737.2300,N gives 47.6205.
    /// </summary>
    private static decimal ToDegrees(string value, string hemisphere)
    {
      decimal v = ToDecimal(value);
      decimal degrees = Math.Truncate(v / 100);
      decimal result = Math.Round(degrees + (v - degrees * 100) / 60, 6);
      return hemisphere == "S" || hemisphere == "W" ? -result : result;
    }

    private static decimal ToDecimal(string s)
    {
      decimal.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out decimal value);
      return value;
    }

    private static int ToInt(string s)
    {
      int.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, out int value);
      return value;
    }
  }
}
