#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// SMS capabilities of the device; SupportedDcs holds WWAN_SMS_DCS bits.
  /// </summary>
  public class WWAN_SMS_CAPS
  {
    public uint SupportedDcs;
    public WWAN_SMS_MAILBOX_CAPS[] MailBoxes;
  }

  #endregion
}
