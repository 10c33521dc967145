/*
 * Rotation values: zero for 0 degrees, then single bits 1, 2 and 4.
 */
namespace IxroVex.Windows.Forms
{
  #region Enumerations

  public enum Orientations
  {
    Orient0Degrees = 0x00000000,
    Orient90Degrees = 0x00000001,
    Orient180Degrees = 0x00000002,
    Orient270Degrees = 0x00000004
  }

  #endregion
}
