/*
 * Pairs two unsigned values, freq and dur, as one plain value type.
 */
namespace IxroVex.Utility
{
  internal struct BeepType
  {
    #region Fields

    public uint freq;
    public uint dur;

    #endregion
  }
}
