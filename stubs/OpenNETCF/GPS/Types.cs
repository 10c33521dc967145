// Replacement for OpenNETCF.IO.Serial.GPS: the data, states, event arguments and delegates of
// the GPS reader that GALBERA uses.

#region Namespaces

using System;

#endregion

namespace OpenNETCF.IO.Serial.GPS
{
  #region Enumerations

  /// <summary>
  /// Receiver status: no sentences (none yet, or none for some seconds), sentences without a
  /// fix, or a fix.
  /// </summary>
  public enum StatusType
  {
    No_Signal,
    No_Fix,
    Normal
  }

  /// <summary>
  /// States of the reader reported by GpsCommState.
  /// </summary>
  public enum States
  {
    Opening,
    Running,
    Stopping,
    Stopped
  }

  /// <summary>
  /// States of a port and baud rate search reported by GpsAutoDiscovery.
  /// </summary>
  public enum AutoDiscoverStates
  {
    Testing,
    Found,
    NotFound
  }

  /// <summary>
  /// The eight compass points; a course maps to the nearest.
  /// </summary>
  public enum CompassDirection
  {
    N,
    NE,
    E,
    SE,
    S,
    SW,
    W,
    NW
  }

  #endregion

  /// <summary>
  /// A position from GGA: decimal degrees, negative south and west, and altitude in metres.
  /// </summary>
  public class Position
  {
    public decimal Latitude_Decimal { get; internal set; }
    public decimal Longitude_Decimal { get; set; }
    public decimal Altitude { get; internal set; }

    public Position clone()
    {
      return (Position)MemberwiseClone();
    }
  }

  /// <summary>
  /// Speed and course from RMC.
  /// </summary>
  public class Movement
  {
    public decimal SpeedMph { get; internal set; }
    public CompassDirection Compass { get; internal set; }
  }

  /// <summary>
  /// A satellite in view from GSV; Active when GSA lists it as used in the fix.
  /// </summary>
  public class Satellite
  {
    public int ID { get; internal set; }
    public int SNR { get; internal set; }
    public bool Active { get; internal set; }
  }

  public class GpsCommStateEventArgs : EventArgs
  {
    public GpsCommStateEventArgs(States state)
    {
      State = state;
    }

    public States State { get; }
  }

  public class GpsSentenceEventArgs : EventArgs
  {
    public GpsSentenceEventArgs(string sentence)
    {
      Sentence = sentence;
    }

    /// <summary>
    /// The whole sentence, from $ to the checksum.
    /// </summary>
    public string Sentence { get; }
  }

  #region Delegates

  public delegate void GpsCommStateEventHandler(object sender, GpsCommStateEventArgs e);

  public delegate void GpsSentenceEventHandler(object sender, GpsSentenceEventArgs e);

  public delegate void PositionEventHandler(object sender, Position pos);

  public delegate void MovementEventHandler(object sender, Movement mov);

  public delegate void SatelliteEventHandler(object sender, Satellite[] satellites);

  public delegate void ErrorEventHandler(object sender, Exception exception, string message, string gps_data);

  public delegate void GpsAutoDiscoveryEventHandler(object sender, AutoDiscoverStates state, string port, BaudRates bauds);

  #endregion
}
