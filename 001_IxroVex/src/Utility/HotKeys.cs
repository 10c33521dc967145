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
  /// sender, and the key message still goes on to its window.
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
    /// Raises KeyPressed for WM_KEYDOWN of a registered key, whose virtual key is in WParam.
    /// Always returns false, so no message is swallowed.
    /// </summary>
    public bool PreFilterMessage(ref Message m)
    {
      if (m.Msg == WM_KEYDOWN)
      {
        int key = m.WParam.ToInt32();
        EventHandler handler = KeyPressed;
        if (_keys.Contains(key) && handler != null)
          handler(key, EventArgs.Empty);
      }
      return false;
    }
  }
}
