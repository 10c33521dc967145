#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  //flag values for flags in available services members in READY_STATE struct
  [Flags]
  public enum WWAN_READY_STATE_FLAGS : uint
  {
    SHUTDOWN		    = 0x00000001,
    PHONEBOOK		    = 0x00000002,
    SMSSTORE		    = 0x00000004,
    INITIALIZED		  = 0x00000008,
    NO_SIM		      = 0x00000010,
    BAD_SIM		      = 0x00000020,
    FAILURE		      = 0x00000040,
    /// <summary>
    /// Covers every bit above the defined flags.
    /// </summary>
    INVMASK         = 0xffffff80,
  }

  #endregion
}
