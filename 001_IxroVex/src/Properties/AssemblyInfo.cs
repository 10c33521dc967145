#region Namespaces

using System.Runtime.CompilerServices;

#endregion

// The unit tests reach the internal structs and the indications window's dispatch.
[assembly: InternalsVisibleTo("IxroVex.Tests")]
