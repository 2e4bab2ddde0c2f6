// Stand-in for the TwinCAT.Ads library: the symbol loader and type system surface of the newer
// library (SymbolLoaderFactory, IAdsSymbolLoader, ISymbol, SymbolCollection) and the sum command
// that reads many symbols in one request (SumSymbolRead), all on the in-memory PLC.
using System;
using System.Collections;
using System.Collections.Generic;
using TwinCAT.Ads;
using TwinCAT.Ads.TypeSystem;

namespace TwinCAT.TypeSystem
{
    public interface IDataType
    {
        string Name { get; }
        int Size { get; }
        Type ManagedType { get; }
    }

    public interface IBitSize
    {
        int Size { get; }
    }

    public interface ISymbol
    {
        string InstanceName { get; }
        string InstancePath { get; }
        IDataType DataType { get; }
    }

    public interface ISymbolLoader
    {
        SymbolCollection Symbols { get; }
    }

    /// <summary>Symbols kept in order, found by instance path (case-insensitive, like PLC names).</summary>
    public class SymbolCollection : Generic.ISymbolCollection<ISymbol>
    {
        private readonly List<ISymbol> items = new List<ISymbol>();

        public int Count { get { return items.Count; } }

        public ISymbol this[int index] { get { return items[index]; } }

        public void Add(ISymbol symbol)
        {
            items.Add(symbol);
        }

        public bool TryGetInstance(string instancePath, out ISymbol symbol)
        {
            symbol = items.Find(s => string.Equals(s.InstancePath, instancePath, StringComparison.OrdinalIgnoreCase));
            return symbol != null;
        }

        public IEnumerator<ISymbol> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return items.GetEnumerator();
        }
    }
}

namespace TwinCAT.TypeSystem.Generic
{
    public interface ISymbolCollection<T> : IEnumerable<T>
    {
        int Count { get; }
        T this[int index] { get; }
        bool TryGetInstance(string instancePath, out T symbol);
    }
}

namespace TwinCAT.Ads
{
    public sealed class SymbolLoaderSettings
    {
        public static readonly SymbolLoaderSettings Default = new SymbolLoaderSettings();
    }
}

namespace TwinCAT.Ads.TypeSystem
{
    public interface IAdsSymbolLoader : TwinCAT.TypeSystem.ISymbolLoader
    {
    }

    public static class SymbolLoaderFactory
    {
        /// <summary>Loads the symbols the connected PLC holds now.</summary>
        public static TwinCAT.TypeSystem.ISymbolLoader Create(TcAdsClient client, SymbolLoaderSettings settings)
        {
            // settings is ignored, and the symbols are copied from the PLC once, at this call. The
            // TwinCAT.Ads library builds its loader according to the settings it is given.
            return new AdsSymbolLoader(client);
        }

        private sealed class AdsSymbolLoader : IAdsSymbolLoader
        {
            public AdsSymbolLoader(TcAdsClient client)
            {
                Symbols = new TwinCAT.TypeSystem.SymbolCollection();
                foreach (TcAdsSymbolInfo symbol in client.LoadSymbols())
                    Symbols.Add(symbol);
            }

            public TwinCAT.TypeSystem.SymbolCollection Symbols { get; }
        }
    }
}

namespace TwinCAT.Ads.SumCommand
{
    /// <summary>Reads the values of several symbols in one sum request (index group 0xF080).</summary>
    public class SumSymbolRead
    {
        private readonly TcAdsClient client;
        private readonly List<TcAdsSymbolInfo> symbols = new List<TcAdsSymbolInfo>();

        public SumSymbolRead(TcAdsClient client, TwinCAT.TypeSystem.SymbolCollection symbols)
        {
            this.client = client;
            foreach (TwinCAT.TypeSystem.ISymbol s in symbols)
                this.symbols.Add((TcAdsSymbolInfo)s);
        }

        public object[] Read()
        {
            int dataLength = 0;
            AdsStream request = new AdsStream(symbols.Count * 12);
            AdsBinaryWriter writer = new AdsBinaryWriter(request);
            foreach (TcAdsSymbolInfo s in symbols)
            {
                writer.Write((uint)s.IndexGroup);
                writer.Write((uint)s.IndexOffset);
                writer.Write((uint)s.Size);
                dataLength += s.Size;
            }
            AdsStream reply = new AdsStream(symbols.Count * 4 + dataLength);
            client.ReadWrite((int)AdsReservedIndexGroups.SumCommandRead, symbols.Count, reply, request);

            byte[] data = reply.ToArray();
            object[] values = new object[symbols.Count];
            int pos = symbols.Count * 4;
            for (int i = 0; i < symbols.Count; i++)
            {
                TcAdsSymbolInfo s = symbols[i];
                int error = BitConverter.ToInt32(data, i * 4);
                if (error != 0)
                    throw new AdsErrorException((AdsErrorCode)error, "Sum read of " + s.Name + " failed");
                values[i] = PlcMarshal.FromBytes(data, pos, s.DataType.ManagedType, PlcMarshal.ArgsFor(s.DataType.ManagedType, s.Datatype, s.Size));
                pos += s.Size;
            }
            return values;
        }
    }
}
