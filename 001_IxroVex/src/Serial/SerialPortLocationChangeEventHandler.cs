/*
 * Declares handler signatures for serial port attach, detach and location change events; each
 * takes a sender and its own event object.
 */
#region Namespaces


#endregion

namespace IxroVex.Serial
{
  #region Delegates

  public delegate void SerialPortAttachedEventHandler(object sender,
    SerialPortAttachedEvent e);

  public delegate void SerialPortDetachedEventHandler(object sender,
    SerialPortDetachedEvent e);

  public delegate void SerialPortLocationChangeEventHandler(object sender,
    SerialPortLocationChangeEvent ePort);

  #endregion
}
