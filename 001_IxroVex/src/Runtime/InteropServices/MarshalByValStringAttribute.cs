#region Namespaces

using System;
using System.IO;
using System.Reflection;
using System.Text;

#endregion

namespace IxroVex.Runtime.InteropServices
{
  #region Nested Types

  /// <summary>
  /// Marshals a string field as a fixed buffer of Length UTF-16 code units: shorter strings are
  /// padded with NUL, longer ones cut, and reading stops at the first NUL.
  /// </summary>
  [AttributeUsage(AttributeTargets.Field)]
  public class MarshalByValStringAttribute : Attribute, IMarshalAttribute
  {
    private int length;

    public MarshalByValStringAttribute(int length)
    {
      this.length = length;
    }

    public void MarshalTo(object structure, FieldInfo field, BinaryWriter writer)
    {
      string value = (string)field.GetValue(structure) ?? "";
      for (int i = 0; i < length; i++)
        writer.Write(i < value.Length ? (ushort)value[i] : (ushort)0);
    }

    public void MarshalFrom(BinaryReader reader, object structure, FieldInfo field)
    {
      StringBuilder value = new StringBuilder();
      bool ended = false;
      for (int i = 0; i < length; i++)
      {
        char c = (char)reader.ReadUInt16();
        ended |= c == '\0';
        if (!ended)
          value.Append(c);
      }
      field.SetValue(structure, value.ToString());
    }

    public int Sizeof(object structure, FieldInfo field)
    {
      return length * 2;
    }
  }

  #endregion
}
