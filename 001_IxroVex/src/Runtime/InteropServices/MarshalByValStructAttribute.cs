#region Namespaces

using System;
using System.IO;
using System.Reflection;

#endregion

namespace IxroVex.Runtime.InteropServices
{
  #region Nested Types

  /// <summary>
  /// Marshals a nested struct field inline, field by field; a byte[] field is marshalled inline
  /// at its current length.
  /// </summary>
  [AttributeUsage(AttributeTargets.Field)]
  public class MarshalByValStructAttribute : Attribute, IMarshalAttribute
  {
    public void MarshalTo(object structure, FieldInfo field, BinaryWriter writer)
    {
      Marshalling.WriteValue(writer, field.GetValue(structure), field.FieldType);
    }

    public void MarshalFrom(BinaryReader reader, object structure, FieldInfo field)
    {
      field.SetValue(structure,
        Marshalling.ReadValue(reader, field.FieldType, field.GetValue(structure)));
    }

    public int Sizeof(object structure, FieldInfo field)
    {
      return Marshalling.SizeofValue(field.GetValue(structure), field.FieldType);
    }
  }

  #endregion
}
