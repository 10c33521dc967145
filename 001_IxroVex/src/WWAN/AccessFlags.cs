/*
 * Bit flags, combinable with OR, each enabling one kind of set request; zero enables none.
 */
#region Namespaces

using System;
using IxroVex.Runtime.InteropServices;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  [Flags]
  public enum AccessFlags:uint
  {
    EnableSetPin = 0x00000001,
    EnableSetRegisterState=0x00000002,
    EnableSetProvisionedContexts = 0x00000004
  }

  #endregion
}
