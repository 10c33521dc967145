/*
 * Authentication kinds for a context as uint codes; None is 1, not 0, because zero is Unknown, and
 * Max ends the list.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_CONTEXT_AUTHENTICATION : uint
  {
    WwanContextAuthenticationUnknown	= 0,
    WwanContextAuthenticationNone			= 1,
    WwanContextAuthenticationChap			= 2,
    WwanContextAuthenticationPap			= 3,
    WwanContextAuthenticationEap			= 4,
    WwanContextAuthenticationMax			= 5
  };

  #endregion
}
