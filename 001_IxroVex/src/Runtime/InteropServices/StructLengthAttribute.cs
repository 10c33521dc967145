#region Namespaces

using System;
using System.IO;
using System.Reflection;

#endregion

namespace IxroVex.Runtime.InteropServices
{
  #region Nested Types

  /// <summary>
  /// Marks a 4-byte int or uint field that receives the whole marshalled size of its structure
  /// when the structure is written; reading gives back the stored value.
  /// </summary>
  [AttributeUsage(AttributeTargets.Field)]
  public class StructLengthAttribute : Attribute, IMarshalAttribute
  {
    public void MarshalTo(object structure, FieldInfo field, BinaryWriter writer)
    {
      writer.Write(Marshalling.Sizeof(structure));
    }

    public void MarshalFrom(BinaryReader reader, object structure, FieldInfo field)
    {
      field.SetValue(structure, Marshalling.ReadValue(reader, field.FieldType, null));
    }

    public int Sizeof(object structure, FieldInfo field)
    {
      return 4;
    }
  }

  #endregion
}
