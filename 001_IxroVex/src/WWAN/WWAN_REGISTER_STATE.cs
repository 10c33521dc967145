/*
 * Network registration states as uint codes; Home (3) and Roaming (4) sit between Searching and
 * Denied, with Max at 6.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_REGISTER_STATE : uint
  {
    WwanRegisterStateUnknown = 0,
    WwanRegisterStateDeregistered = 1,
    WwanRegisterStateSearching = 2,
    WwanRegisterStateHome = 3,
    WwanRegisterStateRoaming = 4,
    WwanRegisterStateDenied = 5,
    WwanRegisterStateMax = 6
  }

  #endregion
}
