#region Namespaces

using System;
using System.Collections.Generic;
using System.Windows.Forms;

#endregion

namespace IxroVex.Utility
{
  /// <summary>
  /// Watches the application's messages for key presses of registered keys. Each instance adds
  /// itself as a message filter when created; KeyPressed carries the key code as an Int32 in
  /// sender, and the key-down of a registered key is taken, so it does not reach its window.
  /// </summary>
  public class HotKeys : IMessageFilter
  {
    #region Constants

    private const int WM_KEYDOWN = 0x0100;

    #endregion

    #region Fields

    private readonly List<int> _keys = new List<int>();

    #endregion

    /// <summary>
    /// Raised on each key-down of a registered key (repeats included); sender is the key code.
    /// </summary>
    public event EventHandler KeyPressed;

    public HotKeys()
    {
      Application.AddMessageFilter(this);
    }

    public void Register(Keys key)
    {
      _keys.Add((int)key);
    }

    public void UnRegister(Keys key)
    {
      _keys.Remove((int)key);
    }

    /// <summary>
    /// Raises KeyPressed for WM_KEYDOWN of a registered key, whose virtual key is in WParam, and
    /// returns true to take it; every other message goes on (false).
    /// </summary>
    public bool PreFilterMessage(ref Message m)
    {
      if (m.Msg == WM_KEYDOWN)
      {
        int key = m.WParam.ToInt32();
        EventHandler handler = KeyPressed;
        if (_keys.Contains(key))
        {
          if (handler != null)
            handler(key, EventArgs.Empty);
          return true;
        }
      }
      return false;
    }
  }
}
