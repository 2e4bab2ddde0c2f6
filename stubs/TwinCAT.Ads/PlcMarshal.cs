// Stand-in for the TwinCAT.Ads library: conversion between .NET values and the bytes of PLC memory
// (little endian; STRING(n) as n+1 zero-terminated ANSI bytes; TIME as milliseconds and DATE/DT as
// seconds since 1970 in 4 bytes; arrays element after element; structs by their layout).
using System;
using System.Runtime.InteropServices;

namespace TwinCAT.Ads
{
    internal static class PlcMarshal
    {
        private static readonly DateTime Epoch = new DateTime(1970, 1, 1);

        internal static int ElementSize(Type t)
        {
            if (t == typeof(bool) || t == typeof(byte) || t == typeof(sbyte)) return 1;
            if (t == typeof(short) || t == typeof(ushort)) return 2;
            if (t == typeof(int) || t == typeof(uint) || t == typeof(float)) return 4;
            if (t == typeof(long) || t == typeof(ulong) || t == typeof(double)) return 8;
            if (t == typeof(TimeSpan) || t == typeof(DateTime)) return 4;
            if (t.IsValueType && !t.IsPrimitive && !t.IsEnum) return Marshal.SizeOf(t);
            if (t.IsEnum) return ElementSize(Enum.GetUnderlyingType(t));
            throw new ArgumentException("Type " + t.FullName + " is not supported by the ADS marshaller");
        }

        private static int Count(int[] dims, int from)
        {
            int n = 1;
            for (int i = from; i < dims.Length; i++) n *= dims[i];
            return n;
        }

        internal static int SizeOf(Type type, int[] args)
        {
            if (type == typeof(string))
            {
                if (args == null || args.Length == 0) throw new ArgumentException("A string needs its length as argument");
                return args[0] + 1;
            }
            if (type.IsArray)
            {
                Type e = type.GetElementType();
                if (args == null || args.Length == 0) throw new ArgumentException("An array needs its dimensions as arguments");
                if (e == typeof(string)) return (args[0] + 1) * Count(args, 1);
                return ElementSize(e) * Count(args, 0);
            }
            return ElementSize(type);
        }

        internal static object FromBytes(byte[] data, int offset, Type type, int[] args)
        {
            if (type == typeof(string))
                return PlcText.FromBytes(data, offset, SizeOf(type, args));
            if (type.IsArray)
            {
                Type e = type.GetElementType();
                if (e == typeof(string))
                {
                    int len = args[0] + 1;
                    int n = Count(args, 1);
                    string[] result = new string[n];
                    for (int i = 0; i < n; i++) result[i] = PlcText.FromBytes(data, offset + i * len, len);
                    return result;
                }
                int size = ElementSize(e);
                Array array = args.Length > 1 ? Array.CreateInstance(e, args) : Array.CreateInstance(e, args[0]);
                int k = 0;
                foreach (int[] index in Indexes(args))
                {
                    array.SetValue(Scalar(data, offset + k * size, e), index);
                    k++;
                }
                return array;
            }
            return Scalar(data, offset, type);
        }

        private static System.Collections.Generic.IEnumerable<int[]> Indexes(int[] dims)
        {
            int[] index = new int[dims.Length];
            int total = Count(dims, 0);
            for (int k = 0; k < total; k++)
            {
                yield return (int[])index.Clone();
                for (int d = dims.Length - 1; d >= 0; d--)
                {
                    if (++index[d] < dims[d]) break;
                    index[d] = 0;
                }
            }
        }

        private static object Scalar(byte[] data, int offset, Type t)
        {
            if (t == typeof(bool)) return data[offset] != 0;
            if (t == typeof(byte)) return data[offset];
            if (t == typeof(sbyte)) return unchecked((sbyte)data[offset]);
            if (t == typeof(short)) return BitConverter.ToInt16(data, offset);
            if (t == typeof(ushort)) return BitConverter.ToUInt16(data, offset);
            if (t == typeof(int)) return BitConverter.ToInt32(data, offset);
            if (t == typeof(uint)) return BitConverter.ToUInt32(data, offset);
            if (t == typeof(long)) return BitConverter.ToInt64(data, offset);
            if (t == typeof(ulong)) return BitConverter.ToUInt64(data, offset);
            if (t == typeof(float)) return BitConverter.ToSingle(data, offset);
            if (t == typeof(double)) return BitConverter.ToDouble(data, offset);
            if (t == typeof(TimeSpan)) return TimeSpan.FromMilliseconds(BitConverter.ToUInt32(data, offset));
            if (t == typeof(DateTime)) return Epoch.AddSeconds(BitConverter.ToUInt32(data, offset));
            if (t.IsEnum) return Enum.ToObject(t, Scalar(data, offset, Enum.GetUnderlyingType(t)));
            int size = Marshal.SizeOf(t);
            IntPtr p = Marshal.AllocHGlobal(size);
            try
            {
                Marshal.Copy(data, offset, p, size);
                return Marshal.PtrToStructure(p, t);
            }
            finally { Marshal.FreeHGlobal(p); }
        }

        /// <summary>The bytes of a value; a string takes args[0] characters, else its own length.</summary>
        internal static byte[] ToBytes(object value, int[] args)
        {
            if (value == null) throw new ArgumentNullException(nameof(value));
            Type t = value.GetType();
            if (t == typeof(string))
            {
                string s = (string)value;
                return PlcText.ToBytes(s, (args != null && args.Length > 0 ? args[0] : PlcText.Ansi.GetByteCount(s)) + 1);
            }
            if (t.IsArray)
            {
                Array array = (Array)value;
                Type e = t.GetElementType();
                if (e == typeof(string))
                {
                    int len = (args != null && args.Length > 0 ? args[0] : 80) + 1;
                    byte[] all = new byte[len * array.Length];
                    int i = 0;
                    foreach (object o in array) { Array.Copy(PlcText.ToBytes((string)o, len), 0, all, i * len, len); i++; }
                    return all;
                }
                int size = ElementSize(e);
                byte[] result = new byte[size * array.Length];
                int k = 0;
                foreach (object o in array) { Array.Copy(ScalarBytes(o), 0, result, k * size, size); k++; }
                return result;
            }
            return ScalarBytes(value);
        }

        private static byte[] ScalarBytes(object v)
        {
            Type t = v.GetType();
            if (t == typeof(bool)) return new[] { (byte)((bool)v ? 1 : 0) };
            if (t == typeof(byte)) return new[] { (byte)v };
            if (t == typeof(sbyte)) return new[] { unchecked((byte)(sbyte)v) };
            if (t == typeof(short)) return BitConverter.GetBytes((short)v);
            if (t == typeof(ushort)) return BitConverter.GetBytes((ushort)v);
            if (t == typeof(int)) return BitConverter.GetBytes((int)v);
            if (t == typeof(uint)) return BitConverter.GetBytes((uint)v);
            if (t == typeof(long)) return BitConverter.GetBytes((long)v);
            if (t == typeof(ulong)) return BitConverter.GetBytes((ulong)v);
            if (t == typeof(float)) return BitConverter.GetBytes((float)v);
            if (t == typeof(double)) return BitConverter.GetBytes((double)v);
            if (t == typeof(TimeSpan)) return BitConverter.GetBytes((uint)((TimeSpan)v).TotalMilliseconds);
            if (t == typeof(DateTime)) return BitConverter.GetBytes((uint)((DateTime)v - Epoch).TotalSeconds);
            if (t.IsEnum) return ScalarBytes(Convert.ChangeType(v, Enum.GetUnderlyingType(t)));
            if (!t.IsValueType) throw new ArgumentException("Type " + t.FullName + " is not supported by the ADS marshaller");
            int size = Marshal.SizeOf(t);
            byte[] data = new byte[size];
            IntPtr p = Marshal.AllocHGlobal(size);
            try
            {
                Marshal.StructureToPtr(v, p, false);
                Marshal.Copy(p, data, 0, size);
            }
            finally { Marshal.FreeHGlobal(p); }
            return data;
        }

        /// <summary>The arguments (string length, array length) that read a whole symbol of this type.</summary>
        internal static int[] ArgsFor(Type managed, AdsDatatypeId id, int size)
        {
            if (managed == null) return null;
            if (managed == typeof(string)) return new[] { Math.Max(0, size - 1) };
            if (managed.IsArray)
            {
                Type e = managed.GetElementType();
                if (e == typeof(string)) return new[] { 80, Math.Max(1, size / 81) };
                return new[] { size / ElementSize(e) };
            }
            return null;
        }

        /// <summary>The .NET type and ADS type id of a PLC type name (as a .tpy file spells it).</summary>
        internal static void FromPlcType(string typeName, int size, out AdsDatatypeId id, out Type managed)
        {
            string t = typeName.Trim().ToUpperInvariant();
            bool isArray = t.StartsWith("ARRAY");
            if (isArray)
            {
                int of = t.LastIndexOf(" OF ", StringComparison.Ordinal);
                t = of >= 0 ? t.Substring(of + 4).Trim() : "";
            }
            Type e = null;
            id = AdsDatatypeId.ADST_BIGTYPE;
            if (t.StartsWith("STRING")) { e = typeof(string); id = AdsDatatypeId.ADST_STRING; }
            else
                switch (t)
                {
                    case "BOOL": e = typeof(bool); id = AdsDatatypeId.ADST_BIT; break;
                    case "BYTE": case "USINT": e = typeof(byte); id = AdsDatatypeId.ADST_UINT8; break;
                    case "SINT": e = typeof(sbyte); id = AdsDatatypeId.ADST_INT8; break;
                    case "INT": e = typeof(short); id = AdsDatatypeId.ADST_INT16; break;
                    case "WORD": case "UINT": e = typeof(ushort); id = AdsDatatypeId.ADST_UINT16; break;
                    case "DINT": e = typeof(int); id = AdsDatatypeId.ADST_INT32; break;
                    case "DWORD": case "UDINT": e = typeof(uint); id = AdsDatatypeId.ADST_UINT32; break;
                    case "LINT": e = typeof(long); id = AdsDatatypeId.ADST_INT64; break;
                    case "LWORD": case "ULINT": e = typeof(ulong); id = AdsDatatypeId.ADST_UINT64; break;
                    case "REAL": e = typeof(float); id = AdsDatatypeId.ADST_REAL32; break;
                    case "LREAL": e = typeof(double); id = AdsDatatypeId.ADST_REAL64; break;
                    case "TIME": case "TOD": case "TIME_OF_DAY": e = typeof(TimeSpan); break;
                    case "DATE": case "DT": case "DATE_AND_TIME": e = typeof(DateTime); break;
                }
            if (isArray && e == typeof(string)) id = AdsDatatypeId.ADST_BIGTYPE; // an array of strings is a big type, as on the PLC
            if (e == null) { managed = isArray ? typeof(byte[]) : null; return; }
            managed = isArray ? e.MakeArrayType() : e;
        }
    }
}
