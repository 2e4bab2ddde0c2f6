// Stand-in for the MX02 web service: runs the loopback SOAP responder on its own, for starting the
// programs by hand ("mono Mx02Service.exe [port]"); it logs each report it receives.
using System;
using System.Threading;

namespace Mx02Service
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 0;
            using (var server = new Mx02Server(port))
            {
                Console.WriteLine("MX02 service stand-in listening on " + server.Address);
                int seenItems = 0, seenModes = 0;
                while (true)
                {
                    Thread.Sleep(500);
                    var items = server.ItemsDone;
                    for (; seenItems < items.Length; seenItems++)
                        Console.WriteLine("ItemDone station {0}: {1} / {2} {3} 1/100mm remnant={4} {5}", items[seenItems].Station, items[seenItems].BarBarCode, items[seenItems].BarCode, items[seenItems].LengthHundredthMM, items[seenItems].IsRemnant, items[seenItems].Status);
                    var modes = server.RunningModeReports;
                    for (; seenModes < modes.Length; seenModes++)
                        Console.WriteLine("RunningMode station {0}: {1} {2} {3}", modes[seenModes].Station, modes[seenModes].RunningMode, modes[seenModes].DefaultCode, modes[seenModes].DefaultLabel);
                }
            }
        }
    }
}
