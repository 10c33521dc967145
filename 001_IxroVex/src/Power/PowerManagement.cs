#region Namespaces

using System;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;

#endregion

namespace IxroVex.Power
{
  /// <summary>
  /// Reports the device's power transitions. It asks coredll for transition notifications through a
  /// message queue and raises PowerTransitionEvent on a background thread for each broadcast, so
  /// handlers run off the UI thread. Dispose stops the thread and releases the queue.
  /// </summary>
  public class PowerManagement : IDisposable
  {
    #region Nested Types

    [StructLayout(LayoutKind.Sequential)]
    private struct MSGQUEUEOPTIONS
    {
      public int dwSize;
      public int dwFlags;
      public int dwMaxMessages;
      public int cbMaxMessage;
      public int bReadAccess;
    }

    #endregion

    #region Constants

    private const int PBT_TRANSITION = 0x1;
    /// <summary>
    /// A POWER_BROADCAST: Message, Flags and Length (4 bytes each), then the state name in UTF-16
    /// of Length bytes.
    /// </summary>
    private const int HeaderSize = 12;
    private const int MaxMessageSize = HeaderSize + 2 * 256;
    /// <summary>
    /// How long one read waits, in milliseconds; Dispose waits at most this long for the thread.
    /// </summary>
    private const int ReadTimeout = 250;

    #endregion

    #region Fields

    private readonly IntPtr _queue;
    private readonly IntPtr _notifications;
    private readonly Thread _thread;
    private volatile bool _running = true;

    #endregion

    /// <summary>
    /// Raised for each power transition, with the name of the new state.
    /// </summary>
    public event PowerTransitionEventHandler PowerTransitionEvent;

    public PowerManagement()
    {
      MSGQUEUEOPTIONS options = new MSGQUEUEOPTIONS();
      options.dwSize = Marshal.SizeOf(typeof(MSGQUEUEOPTIONS));
      options.cbMaxMessage = MaxMessageSize;
      options.bReadAccess = 1;
      _queue = CreateMsgQueue(null, ref options);
      _notifications = RequestPowerNotifications(_queue, PBT_TRANSITION);

      _thread = new Thread(Listen);
      _thread.IsBackground = true;
      _thread.Start();
    }

    private void Listen()
    {
      byte[] buffer = new byte[MaxMessageSize];
      while (_running)
      {
        int read, flags;
        if (!ReadMsgQueue(_queue, buffer, buffer.Length, out read, ReadTimeout, out flags))
          continue;

        string name = Encoding.Unicode.GetString(buffer, HeaderSize, BitConverter.ToInt32(buffer, 8));
        PowerTransitionEventHandler handler = PowerTransitionEvent;
        if (handler != null)
          handler(this, new PowerTransitionEventArgs(name));
      }
    }

    /// <summary>
    /// Stops the listening thread, then ends the notifications and closes the queue.
    /// </summary>
    public void Dispose()
    {
      _running = false;
      _thread.Join();
      StopPowerNotifications(_notifications);
      CloseMsgQueue(_queue);
    }

    #region Native Methods

    [DllImport("coredll.dll", CharSet = CharSet.Unicode)]
    private static extern IntPtr CreateMsgQueue(string lpszName, ref MSGQUEUEOPTIONS lpOptions);

    [DllImport("coredll.dll")]
    private static extern bool ReadMsgQueue(IntPtr hMsgQ, byte[] lpBuffer, int cbBufferSize,
      out int lpNumberOfBytesRead, int dwTimeout, out int pdwFlags);

    [DllImport("coredll.dll")]
    private static extern bool CloseMsgQueue(IntPtr hMsgQ);

    [DllImport("coredll.dll")]
    private static extern IntPtr RequestPowerNotifications(IntPtr hMsgQ, int Flags);

    [DllImport("coredll.dll")]
    private static extern bool StopPowerNotifications(IntPtr h);

    #endregion
  }
}
