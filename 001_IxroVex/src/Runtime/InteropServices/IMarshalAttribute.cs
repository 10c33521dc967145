/*
 * Contract for attributes that write one field of a structure to a binary stream, read it back
 * into the structure, and report its size.
 */
#region Namespaces

using System;
using System.Reflection;
using System.IO;

#endregion

namespace IxroVex.Runtime.InteropServices
{
  #region Interfaces

  #region Nested Type: IMarshalAttribute

  public interface IMarshalAttribute
  {
    void MarshalTo(object structure, FieldInfo field, BinaryWriter writer);
    void MarshalFrom(BinaryReader reader, object structure, FieldInfo field);
    int Sizeof(object structure, FieldInfo field);
  }

  #endregion

  #endregion
}
