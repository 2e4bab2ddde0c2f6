// Stand-in for the TwinCAT.Ads library: symbol information of the in-memory PLC (ITcAdsSymbol,
// ITcAdsSymbol5, TcAdsSymbolInfo, TcAdsSymbolInfoLoader) and the data type description the
// parts read from it (DataType.ManagedType, DataTypeId).
using System;
using System.Collections.Generic;
using TwinCAT.TypeSystem;

namespace TwinCAT.Ads
{
    public interface ITcAdsSymbol
    {
        string Name { get; }
        string ShortName { get; }
        string Type { get; }
        string TypeName { get; }
        string Comment { get; }
        int Size { get; }
        long IndexGroup { get; }
        long IndexOffset { get; }
        AdsDatatypeId Datatype { get; }
    }

    public interface ITcAdsSymbol5 : ITcAdsSymbol
    {
        IDataType DataType { get; }
        AdsDatatypeId DataTypeId { get; }
    }

    /// <summary>A symbol of the PLC: name, type, size and place (index group/offset) in its memory.</summary>
    public class TcAdsSymbolInfo : ITcAdsSymbol5, ISymbol, IBitSize
    {
        internal TcAdsSymbolInfo(PlcSymbol entry)
        {
            Name = entry.Name;
            Type = entry.TypeName;
            Comment = entry.Comment ?? "";
            Size = entry.Size;
            IndexGroup = entry.IndexGroup;
            IndexOffset = entry.IndexOffset;
            Datatype = entry.DataTypeId;
            DataType = new TypeSystem.DataType(entry.TypeName, entry.DataTypeId, entry.Size, entry.ManagedType);
        }

        public string Name { get; }
        public string ShortName { get { return InstanceName; } }
        public string Type { get; }
        public string TypeName { get { return Type; } }
        public string Comment { get; }
        public int Size { get; }
        public long IndexGroup { get; }
        public long IndexOffset { get; }
        public AdsDatatypeId Datatype { get; }
        public AdsDatatypeId DataTypeId { get { return Datatype; } }
        public IDataType DataType { get; }
        public string InstanceName
        {
            get
            {
                int dot = Name.LastIndexOf('.');
                return dot >= 0 ? Name.Substring(dot + 1) : Name;
            }
        }
        public string InstancePath { get { return Name; } }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>Looks up symbols of the PLC the client is connected to.</summary>
    public class TcAdsSymbolInfoLoader
    {
        private readonly TcAdsClient client;

        internal TcAdsSymbolInfoLoader(TcAdsClient client)
        {
            this.client = client;
        }

        public TcAdsSymbolInfo FindSymbol(string name)
        {
            return (TcAdsSymbolInfo)client.ReadSymbolInfo(name);
        }
    }

    public sealed class AdsVersion
    {
        internal AdsVersion(int version, int revision, int build)
        {
            Version = version;
            Revision = revision;
            Build = build;
        }

        public int Version { get; }
        public int Revision { get; }
        public int Build { get; }
    }

    public struct DeviceInfo
    {
        internal DeviceInfo(string name, AdsVersion version)
        {
            Name = name;
            Version = version;
        }

        public string Name { get; }
        public AdsVersion Version { get; }
    }

    public struct StateInfo
    {
        public StateInfo(AdsState adsState, short deviceState)
        {
            AdsState = adsState;
            DeviceState = deviceState;
        }

        public AdsState AdsState { get; set; }
        public short DeviceState { get; set; }
    }

    /// <summary>An AMS net id such as "5.20.30.40.1.1" (six numbers).</summary>
    public sealed class AmsNetId
    {
        private readonly byte[] bytes;

        public static readonly AmsNetId Empty = new AmsNetId(new byte[6]);
        public static readonly AmsNetId Local = new AmsNetId(new byte[] { 127, 0, 0, 1, 1, 1 });

        public AmsNetId(string netId)
        {
            AmsNetId parsed;
            if (!TryParse(netId, out parsed))
                throw new FormatException("Invalid AmsNetId: " + netId);
            bytes = parsed.bytes;
        }

        public AmsNetId(byte[] bytes)
        {
            if (bytes == null || bytes.Length != 6) throw new ArgumentException("An AmsNetId has 6 bytes", nameof(bytes));
            this.bytes = (byte[])bytes.Clone();
        }

        public static bool TryParse(string netId, out AmsNetId result)
        {
            result = null;
            if (string.IsNullOrWhiteSpace(netId)) return false;
            string[] parts = netId.Trim().Split('.');
            if (parts.Length != 6) return false;
            byte[] b = new byte[6];
            for (int i = 0; i < 6; i++)
                if (!byte.TryParse(parts[i], out b[i])) return false;
            result = new AmsNetId(b);
            return true;
        }

        public bool IsLocal
        {
            get { return Equals(Local) || Equals(Empty); }
        }

        public override bool Equals(object obj)
        {
            AmsNetId other = obj as AmsNetId;
            if (other == null) return false;
            for (int i = 0; i < 6; i++)
                if (bytes[i] != other.bytes[i]) return false;
            return true;
        }

        public override int GetHashCode()
        {
            return ToString().GetHashCode();
        }

        public static bool operator ==(AmsNetId a, AmsNetId b)
        {
            if (ReferenceEquals(a, b)) return true;
            if (ReferenceEquals(a, null) || ReferenceEquals(b, null)) return false;
            return a.Equals(b);
        }

        public static bool operator !=(AmsNetId a, AmsNetId b)
        {
            return !(a == b);
        }

        public override string ToString()
        {
            return string.Join(".", Array.ConvertAll(bytes, x => x.ToString()));
        }
    }
}

namespace TwinCAT.Ads.TypeSystem
{
    /// <summary>The data type of a symbol: its PLC name, ADS type id, size and .NET type.</summary>
    public class DataType : IDataType
    {
        internal DataType(string name, AdsDatatypeId id, int size, Type managedType)
        {
            Name = name;
            DataTypeId = id;
            Size = size;
            ManagedType = managedType;
        }

        public string Name { get; }
        public AdsDatatypeId DataTypeId { get; }
        public int Size { get; }
        public Type ManagedType { get; }

        public override string ToString()
        {
            return Name;
        }
    }
}
