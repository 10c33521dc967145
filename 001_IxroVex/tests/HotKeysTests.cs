/*
 * Checks that HotKeys raises KeyPressed and takes a WM_KEYDOWN only for keys that are currently
 * registered. Every other message, including key-ups and unregistered keys, goes on through the
 * application's filters.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using IxroVex.Utility;
using Xunit;

public class HotKeysTests
{
  private const int WM_KEYDOWN = 0x0100;
  private const int WM_KEYUP = 0x0101;

  [Fact]
  public void RaisesAndTakesKeyDownOfRegisteredKeysOnlyAndLetsOtherMessagesGoOn()
  {
    var hotKeys = new HotKeys();
    var pressed = new List<int>();
    // KeyPressed passes the key as its sender, so the list records each raised key in the order it
    // was raised.
    hotKeys.KeyPressed += (sender, e) => pressed.Add((int)sender);
    hotKeys.Register(Keys.F1);
    hotKeys.Register(Keys.Up);

    Assert.True(Send(WM_KEYDOWN, Keys.F1));
    Assert.False(Send(WM_KEYDOWN, Keys.F3));
    // A key-up is not taken, even for a registered key.
    Assert.False(Send(WM_KEYUP, Keys.Up));
    Assert.True(Send(WM_KEYDOWN, Keys.Up));
    // After UnRegister, F1 is treated like any other unregistered key.
    hotKeys.UnRegister(Keys.F1);
    Assert.False(Send(WM_KEYDOWN, Keys.F1));

    // Only the two taken key-downs were raised; F3, the key-up and the unregistered F1 added
    // nothing.
    Assert.Equal(new[] { (int)Keys.F1, (int)Keys.Up }, pressed);
  }

  // Goes through the application's message filters, where HotKeys adds itself.
  private static bool Send(int msg, Keys key)
  {
    // The key code goes in wParam, where WM_KEYDOWN carries it; hWnd and lParam stay zero.
    Message m = Message.Create(IntPtr.Zero, msg, (IntPtr)(int)key, IntPtr.Zero);
    return Application.FilterMessage(ref m);
  }
}
