/*
 * Tests the ADS wrappers of HMI.Core.AdsConnectivity against an in-memory PLC reached through the
 * TwinCAT.Ads API. The static constructor loads one symbol file into ports 801 and 851 before any
 * test runs. PlcRuntime lets a test switch the router or PLC state, which the clients report
 * through their state events. Events from client threads go into blocking collections and are
 * taken through Next with a 30-second limit, so a missing event fails the test instead of hanging
 * it. Tests that stop the router or PLC start it again in finally, because later tests share the
 * runtime.
 */
using System;
using System.Collections.Concurrent;
using System.Reflection;
using System.Runtime.Serialization;
using System.Threading;
using HMI.Core.AdsConnectivity;
using HMI.Core.AdsConnectivity.Achsen;
using TwinCAT.Ads;
using Xunit;

// The in-memory PLC is shared by the whole process, and one test stops its router.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace HMI.Core.AdsConnectivity.Tests
{
    public class AdsConnectivityTests
    {
        /// <summary>
        /// Upper limit for one event; Next returns as soon as the item arrives.
        /// </summary>
        private static readonly TimeSpan Wait = TimeSpan.FromSeconds(30);

        /// <summary>The PLC's variables, as its .tpy declares them, on both ports.</summary>
        static AdsConnectivityTests()
        {
            // Both ports get the same symbols, so the theories below can run on either.
            foreach (int port in new[] { 801, 851 })
                PlcRuntime.LoadTpy(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.tpy"), "", port);
        }

        /// <summary>Connect asks the service manager (stubs/System.ServiceProcess) whether TwinCAT's service runs.</summary>
        private static T Connected<T>(T client) where T : TcAdsClientBase
        {
            // Fails at once if connecting fails, so each test starts from a connected client.
            Assert.True(client.Connect());
            return client;
        }

        private static T Next<T>(BlockingCollection<T> items)
        {
            T item;
            // TryTake returns false when nothing arrives in time, and the assert fails with the
            // given message.
            Assert.True(items.TryTake(out item, Wait), "no event arrived");
            return item;
        }

        [Fact]
        public void SystemClientConnectsAndFollowsTheRouter()
        {
            var states = new BlockingCollection<AdsState>();
            using (var system = new TcAdsSystem("", 851))
            {
                // The handler may run on another thread; the collection hands each state to the
                // test thread in order.
                system.TcAdsSystemStateChanged += (s, e) => states.Add(e.AdsState);
                try
                {
                    Assert.True(system.Connect());
                    // Connecting reports the running router as Run first.
                    Assert.Equal(AdsState.Run, Next(states));
                    Assert.True(system.SystemIsRunning);
                    Assert.True(system.IsConnected);

                    // Stopping the router is reported as Stop and clears SystemIsRunning.
                    PlcRuntime.SetRouterState(AmsRouterState.Stop);
                    Assert.Equal(AdsState.Stop, Next(states));
                    Assert.False(system.SystemIsRunning);

                    PlcRuntime.SetRouterState(AmsRouterState.Start);
                    Assert.Equal(AdsState.Run, Next(states));
                    // the router handler goes on after raising Run; let it end before disposing
                    Thread.Sleep(200);
                }
                finally
                {
                    // Restarts the router even after a failed assert, so later tests find it
                    // running.
                    PlcRuntime.SetRouterState(AmsRouterState.Start);
                }
            }
        }

        [Fact]
        public void PlcClientFollowsThePlcState()
        {
            var states = new BlockingCollection<AdsState>();
            using (var plc = new TcAdsPlcClient(801))
            {
                plc.AdsClientStateChanged += (s, state) => states.Add(state);
                Connected(plc);
                // Connecting raises Run for the running PLC.
                Assert.Equal(AdsState.Run, Next(states));
                try
                {
                    PlcRuntime.SetState("", 801, AdsState.Stop);
                    Assert.Equal(AdsState.Stop, Next(states));
                    // With the PLC stopped, FindSymbol gives null.
                    Assert.Null(plc.FindSymbol("MAIN.anything"));
                }
                finally
                {
                    PlcRuntime.SetState("", 801, AdsState.Run);
                }
                // Taken after the finally, so this Run is checked only when the steps above
                // passed.
                Assert.Equal(AdsState.Run, Next(states));
                // the state handler goes on after raising Run; let it end before disposing
                Thread.Sleep(200);
            }
        }

        [Fact]
        public void PlcClientConnectsToThePortOfTheRunningService()
        {
            using (var plc = new TcAdsPlcClient(801))
            {
                PlcRuntime.SetRouterState(AmsRouterState.Stop);
                try
                {
                    // With the router stopped, Connect(true) must fail.
                    Assert.False(plc.Connect(true));
                }
                finally
                {
                    PlcRuntime.SetRouterState(AmsRouterState.Start);
                }
                Assert.True(plc.Connect(true));
                // After the restart, the client made for 801 ends up on port 851.
                Assert.Equal(851, plc.ClientPortNo);
            }
        }

        [Fact]
        public void PlcClientWritesAndReadsSymbols()
        {
            using (var plc = Connected(new TcAdsPlcClient(851)))
            {
                Assert.True(plc.WriteSymbol("MAIN.nCount", (short)5, false));
                Assert.Equal((short)5, plc.ReadSymbol("MAIN.nCount"));

                // Text is parsed by the symbol's type; floats take "." in any culture.
                Assert.True(plc.WriteSymbol("MAIN.nCount", "42"));
                Assert.Equal((short)42, plc.ReadSymbol<short>("MAIN.nCount"));
                Assert.True(plc.WriteSymbol("MAIN.fSpeed", 0f, false));
                // fSpeed was reset to 0 first, so the read can only pass if the text write took
                // effect.
                Assert.True(plc.WriteSymbol("MAIN.fSpeed", "3.5"));
                Assert.Equal(3.5f, plc.ReadSymbol("MAIN.fSpeed"));

                // The string is first blanked to 20 spaces, so a leftover value cannot pass.
                // ReadAny reads it back with length 20.
                Assert.True(plc.WriteSymbol("MAIN.sText", new string(' ', 20), false));
                Assert.True(plc.WriteAny("MAIN.sText", "hello"));
                Assert.Equal("hello", plc.ReadAny("MAIN.sText", typeof(string), 20));

                // A second client of the same PLC sees the values.
                using (var other = new TcAdsClient())
                {
                    // A plain TcAdsClient on the same port reads the value written through the
                    // wrapper.
                    other.Connect(851);
                    Assert.Equal((short)42, other.ReadSymbol("MAIN.nCount", typeof(short), false));
                }
            }
        }

        [Fact]
        public void UnknownSymbolReadsNothingAndReportsAnError()
        {
            var errors = new ConcurrentQueue<string>();
            using (var plc = Connected(new TcAdsPlcClient(851)))
            {
                // Errors come as events, not exceptions; the read itself returns null.
                plc.Error += (s, e) => errors.Enqueue(e.ToString());
                Assert.Null(plc.ReadSymbol("MAIN.doesNotExist"));
                // Checked right after the read, so the error is expected before ReadSymbol
                // returns.
                Assert.False(errors.IsEmpty);
            }
        }

        [Fact]
        public void NotificationsReportChangesUntilDeleted()
        {
            var values = new BlockingCollection<object>();
            TcAdsValueChangedEventHandler handler = (s, item) => values.Add(item.NotificationEventArgs.Value);
            using (var writer = new TcAdsClient())
            using (var plc = Connected(new TcAdsPlcClient(851)))
            {
                writer.Connect(851);
                // Sets a known value before the notification is added.
                writer.WriteSymbol("MAIN.bStart", false, false);

                // Adding the notification reports the current value, false, at once.
                Assert.True(plc.AddAdsNotification("MAIN.bStart", handler, 10, AdsTransMode.OnChange, null));
                Assert.Equal(false, Next(values));

                writer.WriteSymbol("MAIN.bStart", true, false);
                Assert.Equal(true, Next(values));
                // Writing the same value again must not notify; the final TryTake covers this
                // case.
                writer.WriteSymbol("MAIN.bStart", true, false);

                Assert.True(plc.DeleteAdsNotification("MAIN.bStart", handler));
                writer.WriteSymbol("MAIN.bStart", false, false);
                object late;
                // Waits 300 ms. An item here would come from the unchanged write or from the write
                // after deletion.
                Assert.False(values.TryTake(out late, 300), "no value after the notification was deleted or when nothing changed");
            }
        }

        [Theory]
        [InlineData(801)]
        [InlineData(851)]
        public void SumReadReadsManyVariablesAtOnce(int port)
        {
            using (var writer = new TcAdsClient())
            using (var plc = Connected(new TcAdsPlcClient(port)))
            {
                writer.Connect(port);
                // Each variable gets a distinct value of its own type before the sum read.
                writer.WriteSymbol("GVL.nInt", (short)-7, false);
                writer.WriteSymbol("GVL.nDint", 123456, false);
                writer.WriteSymbol("GVL.fLreal", 2.25, false);
                writer.WriteSymbol("GVL.bFlag", true, false);
                writer.WriteSymbol("GVL.sName", "Profil", false);

                var data = new[]
                {
                    new PlcVarData { VariableName = "GVL.nInt" },
                    new PlcVarData { VariableName = "GVL.nDint" },
                    new PlcVarData { VariableName = "GVL.fLreal" },
                    new PlcVarData { VariableName = "GVL.bFlag" },
                    new PlcVarData { VariableName = "GVL.sName" },
                    new PlcVarData { VariableName = "GVL.missing" },
                };
                // Results come back in the PlcVarData elements of data, which is passed by ref.
                plc.ReadPlcSumCommando(ref data);

                Assert.Equal((short)-7, data[0].VariableValue);
                Assert.Equal(123456, data[1].VariableValue);
                Assert.Equal(2.25, data[2].VariableValue);
                Assert.Equal(true, data[3].VariableValue);
                Assert.Equal("Profil", data[4].VariableValue);
                // The type is reported too: GVL.nDint is a 32-bit integer.
                Assert.Equal(AdsDatatypeId.ADST_INT32, data[1].VariableType);
                // An unknown name leaves its entry's value null, while the entries before it are
                // still read.
                Assert.Null(data[5].VariableValue);
            }
        }

        [Theory]
        [InlineData(801)]
        [InlineData(851)]
        public void SumReadGivesEachVariableItsOwnValue(int port)
        {
            using (var writer = new TcAdsClient())
            using (var plc = Connected(new TcAdsPlcClient(port)))
            {
                writer.Connect(port);
                writer.WriteSymbol("GVL.nByte", (byte)9, false);
                writer.WriteSymbol("GVL.nInt", (short)1, false);
                writer.WriteSymbol("MAIN.nInt", (short)2, false);
                // A byte before the others (801), two names ending alike (851).
                var data = new[] { new PlcVarData { VariableName = "GVL.nByte" }, new PlcVarData { VariableName = "GVL.nInt" }, new PlcVarData { VariableName = "MAIN.nInt" } };
                plc.ReadPlcSumCommando(ref data);
                // Each of the two INT variables must get its own value, 1 and 2, not its
                // neighbour's.
                Assert.Equal((short)1, data[1].VariableValue);
                Assert.Equal((short)2, data[2].VariableValue);
            }
        }

        [Fact]
        public void NotificationsComeAgainAfterDisconnectAndConnect()
        {
            var values = new BlockingCollection<object>();
            using (var writer = new TcAdsClient())
            using (var plc = Connected(new TcAdsPlcClient(851)))
            {
                writer.Connect(851);
                writer.WriteSymbol("GVL.nDint", 1, false);
                Assert.True(plc.AddAdsNotification("GVL.nDint", (s, item) => values.Add(item.NotificationEventArgs.Value), 10, AdsTransMode.OnChange, null));
                // Adding the notification reports the current value 1.
                Assert.Equal(1, Next(values));

                Assert.True(plc.Disconnect());
                Connected(plc);
                // After reconnecting, the notification reports the current value again and then
                // follows new writes.
                Assert.Equal(1, Next(values));
                writer.WriteSymbol("GVL.nDint", 2, false);
                Assert.Equal(2, Next(values));
            }
        }

        [Fact]
        public void FloatWrittenAsObjectKeepsItsValueInACommaCulture()
        {
            var culture = Thread.CurrentThread.CurrentCulture;
            using (var plc = Connected(new TcAdsPlcClient(851)))
            {
                try
                {
                    // de-DE writes decimals with a comma; the write must still store 3.5.
                    Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
                    Assert.True(plc.WriteSymbol("MAIN.fSpeed", (object)3.5f));
                    Assert.Equal(3.5f, plc.ReadSymbol("MAIN.fSpeed"));
                }
                finally
                {
                    // Restored in finally so later code on this thread sees the old culture.
                    Thread.CurrentThread.CurrentCulture = culture;
                }
            }
        }

        [Fact]
        public void AxisReadsParametersFollowsPositionAndJogs()
        {
            using (var nc = new TcAdsClient())
            {
                nc.Connect(501);
                // Port 501 is written directly to set up the axis. The values at these index
                // groups and offsets are the ones read back below as axis 3's limits, manual
                // velocities and actual position.
                nc.WriteAny(0x4003, 0x1000D, -100.0);
                nc.WriteAny(0x4003, 0x1000E, 2500.0);
                nc.WriteAny(0x4003, 0x0008, 10.0);
                nc.WriteAny(0x4003, 0x0009, 200.0);
                nc.WriteAny(0x4103, 0x10002, 12.5);

                var axis = new TcAxis();
                var positions = new BlockingCollection<AxisValuesChangedEventArgs>();
                axis.AxisValuesChanged += (s, e) => positions.Add(e);

                // Once AxisNo is set, the parameters read back as written and a first position
                // update carries 12.5.
                axis.AxisNo = 3;
                Assert.Equal(-100.0, axis.Parameter.AxisMinPos);
                Assert.Equal(2500.0, axis.Parameter.AxisMaxPos);
                Assert.Equal(10.0, axis.Parameter.ManVeloSlow);
                Assert.Equal(200.0, axis.Parameter.ManVeloFast);
                Assert.Equal(12.5, Next(positions).ActPosition);

                // A new actual position reaches the handler with the axis id and also updates
                // CurrentPosition.
                nc.WriteAny(0x4103, 0x10002, 80.0);
                var moved = Next(positions);
                Assert.Equal(3, moved.AxisID);
                Assert.Equal(80.0, moved.ActPosition);
                Assert.Equal(80.0, axis.CurrentPosition);

                // Jog: start type 4 is negative, 3 positive, with the manual velocity.
                axis.StartAxisManFast(true);
                Assert.Equal(4u, nc.ReadAny(0x4203, 32, typeof(uint)));
                axis.StartAxisManSlow(false);
                var start = new AdsStream(24);
                // Reads 24 bytes at the same place: the start type at offset 0 and, at offset 16,
                // a double equal to the slow manual velocity 10.0 written above.
                nc.Read(0x4203, 32, start);
                var reader = new AdsBinaryReader(start);
                Assert.Equal(3u, reader.ReadUInt32());
                start.Position = 16;
                Assert.Equal(10.0, reader.ReadDouble());

                // The axis is disposed before the nc client closes.
                axis.Dispose();
            }
        }
    }
}
