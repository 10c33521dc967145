/*
 * Packet attach states as uint codes from 0 to 4, with Unknown at zero and Max, 5, placed one past
 * Denied.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_ATTACH_STATE : uint
  {
    WwanAttachStateUnknown            = 0,
    WwanAttachStateDetached           = 1,
    WwanAttachStateSearching          = 2,
    WwanAttachStateAttached           = 3,
    WwanAttachStateDenied             = 4,
    WwanAttachStateMax                = 5
  }

  #endregion
}
