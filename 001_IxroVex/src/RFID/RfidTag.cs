#region Namespaces


#endregion

namespace IxroVex.RFID
{
  #region Nested Types

  /// <summary>
  /// One tag found by a reader scan; it carries no data.
  /// </summary>
  public class RfidTag
  {
  }

  #endregion
}
