#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  /// <summary>
  /// The list of provisioned contexts.
  /// </summary>
  public class WWAN_CONTEXT_LIST
  {
    public WWAN_CONTEXT[] ContextList;
  }

  #endregion
}
