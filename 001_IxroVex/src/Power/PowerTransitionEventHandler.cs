/*
 * Declares the handler signature for power transition events and a flags enumeration of power
 * states whose bits combine in one value.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.Power
{
  #region Delegates

  public delegate void PowerTransitionEventHandler(object sender,
    PowerTransitionEventArgs e);

  #endregion

  [Flags]
  public enum PowerStates : uint
  {
    On       = 0x00010000,
    Off      = 0x00020000,
    Critical = 0x00040000,
    Boot     = 0x00080000,
    Idle     = 0x00100000,
    Suspend  = 0x00200000,
    Resume   = 0x00400000,
    Reset    = 0x00800000,
    /// <summary>
    /// Sets the top bit, which lies beyond int range, so the enum is based on uint.
    /// </summary>
    Preferred= 0x80000000,
    UserIdle = 0x01000000
  }
}
