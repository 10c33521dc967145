#region Namespaces

using System;
using System.IO;
using System.Linq;
using System.Reflection;

#endregion

namespace IxroVex.Runtime.InteropServices
{
  #region Nested Types

  /// <summary>
  /// Converts structs and classes to and from the byte layout native code uses: instance fields
  /// (public and non-public) in declaration order, little-endian, with no padding added. byte is
  /// 1 byte, short and ushort 2, int, uint and enums over them 4, long, ulong and IntPtr 8. A
  /// field with an IMarshalAttribute is handed to that attribute; a nested struct without one is
  /// written inline, and a byte[] inline at its current length.
  /// </summary>
  public static class Marshalling
  {
    /// <summary>
    /// Returns the marshalled bytes of a struct or class instance.
    /// </summary>
    public static byte[] StructToByte(object structure)
    {
      MemoryStream stream = new MemoryStream();
      WriteValue(new BinaryWriter(stream), structure, structure.GetType());
      return stream.ToArray();
    }

    /// <summary>
    /// Builds an instance of type from the start of bytes; byte[] fields are read at the length
    /// a new instance gives them.
    /// </summary>
    public static object ByteToStruct(byte[] bytes, Type type)
    {
      return ReadValue(new BinaryReader(new MemoryStream(bytes)), type, null);
    }

    /// <summary>
    /// Reads back-to-back instances of type: as many whole elements as bytes holds; a partial
    /// element at the end is ignored.
    /// </summary>
    public static Array ByteToStructArray(byte[] bytes, Type type)
    {
      Array structures = Array.CreateInstance(type, bytes.Length / Sizeof(Create(type)));
      BinaryReader reader = new BinaryReader(new MemoryStream(bytes));
      for (int i = 0; i < structures.Length; i++)
        structures.SetValue(ReadValue(reader, type, null), i);
      return structures;
    }

    /// <summary>
    /// Writes the elements of structures back to back, in array order.
    /// </summary>
    public static byte[] StructArrayToByte(Array structures, Type type)
    {
      MemoryStream stream = new MemoryStream();
      BinaryWriter writer = new BinaryWriter(stream);
      foreach (object structure in structures)
        WriteValue(writer, structure, type);
      return stream.ToArray();
    }

    /// <summary>
    /// Returns the number of bytes StructToByte gives for structure.
    /// </summary>
    public static int Sizeof(object structure)
    {
      return SizeofValue(structure, structure.GetType());
    }

    internal static void WriteValue(BinaryWriter writer, object value, Type type)
    {
      switch (Type.GetTypeCode(type))
      {
        case TypeCode.Byte: writer.Write((byte)value); return;
        case TypeCode.SByte: writer.Write((sbyte)value); return;
        case TypeCode.Int16: writer.Write((short)value); return;
        case TypeCode.UInt16: writer.Write((ushort)value); return;
        case TypeCode.Int32: writer.Write((int)value); return;
        case TypeCode.UInt32: writer.Write((uint)value); return;
        case TypeCode.Int64: writer.Write((long)value); return;
        case TypeCode.UInt64: writer.Write((ulong)value); return;
      }
      if (type == typeof(IntPtr))
        writer.Write(((IntPtr)value).ToInt64());
      else if (type == typeof(byte[]))
        writer.Write((byte[])value ?? new byte[0]);
      else if (Type.GetTypeCode(type) == TypeCode.Object)
      {
        object structure = value ?? Create(type);
        foreach (FieldInfo field in Fields(type))
        {
          IMarshalAttribute attribute = Attribute(field);
          if (attribute != null)
            attribute.MarshalTo(structure, field, writer);
          else
            WriteValue(writer, field.GetValue(structure), field.FieldType);
        }
      }
      else
        throw new NotSupportedException("Cannot marshal a field of type " + type + ".");
    }

    /// <summary>
    /// Reads a value of type; current gives the length of a byte[] to read.
    /// </summary>
    internal static object ReadValue(BinaryReader reader, Type type, object current)
    {
      if (type.IsEnum)
        return Enum.ToObject(type, ReadValue(reader, Enum.GetUnderlyingType(type), null));
      switch (Type.GetTypeCode(type))
      {
        case TypeCode.Byte: return reader.ReadByte();
        case TypeCode.SByte: return reader.ReadSByte();
        case TypeCode.Int16: return reader.ReadInt16();
        case TypeCode.UInt16: return reader.ReadUInt16();
        case TypeCode.Int32: return reader.ReadInt32();
        case TypeCode.UInt32: return reader.ReadUInt32();
        case TypeCode.Int64: return reader.ReadInt64();
        case TypeCode.UInt64: return reader.ReadUInt64();
      }
      if (type == typeof(IntPtr))
        return new IntPtr(reader.ReadInt64());
      if (type == typeof(byte[]))
        return reader.ReadBytes(current == null ? 0 : ((byte[])current).Length);
      if (Type.GetTypeCode(type) != TypeCode.Object)
        throw new NotSupportedException("Cannot marshal a field of type " + type + ".");

      // A struct is boxed once here, so the fields set below all land in the returned box.
      object structure = Create(type);
      foreach (FieldInfo field in Fields(type))
      {
        IMarshalAttribute attribute = Attribute(field);
        if (attribute != null)
          attribute.MarshalFrom(reader, structure, field);
        else
          field.SetValue(structure, ReadValue(reader, field.FieldType, field.GetValue(structure)));
      }
      return structure;
    }

    internal static int SizeofValue(object value, Type type)
    {
      switch (Type.GetTypeCode(type))
      {
        case TypeCode.Byte:
        case TypeCode.SByte: return 1;
        case TypeCode.Int16:
        case TypeCode.UInt16: return 2;
        case TypeCode.Int32:
        case TypeCode.UInt32: return 4;
        case TypeCode.Int64:
        case TypeCode.UInt64: return 8;
      }
      if (type == typeof(IntPtr))
        return 8;
      if (type == typeof(byte[]))
        return value == null ? 0 : ((byte[])value).Length;
      if (Type.GetTypeCode(type) != TypeCode.Object)
        throw new NotSupportedException("Cannot marshal a field of type " + type + ".");

      object structure = value ?? Create(type);
      int size = 0;
      foreach (FieldInfo field in Fields(type))
      {
        IMarshalAttribute attribute = Attribute(field);
        size += attribute != null ? attribute.Sizeof(structure, field)
          : SizeofValue(field.GetValue(structure), field.FieldType);
      }
      return size;
    }

    private static object Create(Type type)
    {
      return Activator.CreateInstance(type, true);
    }

    private static FieldInfo[] Fields(Type type)
    {
      return type.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic)
        .OrderBy(field => field.MetadataToken).ToArray();
    }

    private static IMarshalAttribute Attribute(FieldInfo field)
    {
      return (IMarshalAttribute)field.GetCustomAttributes(true)
        .FirstOrDefault(attribute => attribute is IMarshalAttribute);
    }
  }

  #endregion
}
