/*
 * Timestamp of seven 16-bit fields laid out sequentially; Size = 14 matches seven shorts of two
 * bytes each, so no padding is added.
 */
#region Namespaces

using System;
using System.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  [StructLayout(LayoutKind.Sequential, Size = 14)]
  public struct WWAN_SMS_TIMESTAMP
  {
    public short Year;
    public short Month;
    public short Day;
    public short Hour;
    public short Minute;
    public short Second;
    public short TimeZone;
  }

  #endregion
}
