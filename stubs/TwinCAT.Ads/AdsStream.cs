// Stand-in for the TwinCAT.Ads library: AdsStream (the data buffer of reads and writes) and the
// AdsBinaryReader/AdsBinaryWriter that read and write PLC values in it (little endian, PLC strings
// as fixed-length zero-terminated ANSI text, TIME as milliseconds, DATE/DT as seconds since 1970).
using System;
using System.IO;
using System.Text;

namespace TwinCAT.Ads
{
    public class AdsStream : MemoryStream
    {
        public AdsStream() : base() { }

        public AdsStream(int length) : base(length)
        {
            SetLength(length);
        }

        public AdsStream(byte[] buffer) : base()
        {
            Write(buffer, 0, buffer.Length);
            Position = 0;
        }
    }

    internal static class PlcText
    {
        internal static readonly Encoding Ansi = GetAnsi();

        private static Encoding GetAnsi()
        {
            try { return Encoding.GetEncoding(1252); }
            catch (Exception) { return Encoding.GetEncoding(28591); }
        }

        internal static string FromBytes(byte[] data, int start, int count)
        {
            int end = start;
            int max = Math.Min(data.Length, start + count);
            while (end < max && data[end] != 0) end++;
            return Ansi.GetString(data, start, end - start);
        }

        internal static byte[] ToBytes(string text, int size)
        {
            byte[] result = new byte[size];
            byte[] chars = Ansi.GetBytes(text ?? "");
            Array.Copy(chars, result, Math.Min(chars.Length, Math.Max(0, size - 1)));
            return result;
        }
    }

    public class AdsBinaryReader : BinaryReader
    {
        private static readonly DateTime Epoch = new DateTime(1970, 1, 1);

        public AdsBinaryReader(AdsStream stream) : base(stream, PlcText.Ansi) { }

        public string ReadPlcString(int length)
        {
            byte[] data = ReadBytes(length);
            return PlcText.FromBytes(data, 0, data.Length);
        }

        public string ReadPlcAnsiString(int length)
        {
            return ReadPlcString(length);
        }

        public DateTime ReadPlcDATE()
        {
            return Epoch.AddSeconds(ReadUInt32());
        }

        public TimeSpan ReadPlcTIME()
        {
            return TimeSpan.FromMilliseconds(ReadUInt32());
        }
    }

    public class AdsBinaryWriter : BinaryWriter
    {
        private static readonly DateTime Epoch = new DateTime(1970, 1, 1);

        public AdsBinaryWriter(AdsStream stream) : base(stream, PlcText.Ansi) { }

        public void WritePlcString(string value, int length)
        {
            byte[] data = new byte[length];
            byte[] chars = PlcText.Ansi.GetBytes(value ?? "");
            Array.Copy(chars, data, Math.Min(chars.Length, length));
            Write(data);
        }

        public void WritePlcAnsiString(string value, int length)
        {
            WritePlcString(value, length);
        }

        public void WritePlcType(TimeSpan value)
        {
            Write((uint)value.TotalMilliseconds);
        }

        public void WritePlcType(DateTime value)
        {
            Write((uint)(value - Epoch).TotalSeconds);
        }
    }
}
