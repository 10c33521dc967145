/*
 * PIN formats as uint codes: numeric or alphanumeric, with Unknown at zero and Max last.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_PIN_FORMAT : uint
  {
    WwanPinFormatUnknown = 0,
    WwanPinFormatNumeric = 1,
    WwanPinFormatAlphaNumeric = 2,
    WwanPinFormatMax = 3
  }

  #endregion
}
