// Stand-in for the Windows service manager's ServiceController (Mono does not implement GetServices).
// The one service on this machine is TwinCAT 3's system service, which runs while the PLC stand-in's
// ADS router (stubs/TwinCAT.Ads) does.
using TwinCAT.Ads;

namespace System.ServiceProcess
{
    public enum ServiceControllerStatus
    {
        Stopped = 1,
        StartPending = 2,
        StopPending = 3,
        Running = 4,
        ContinuePending = 5,
        PausePending = 6,
        Paused = 7
    }

    public class ServiceController
    {
        private ServiceController(string serviceName)
        {
            ServiceName = serviceName;
        }

        public string ServiceName { get; }

        public ServiceControllerStatus Status
        {
            get { return PlcRuntime.RouterState == AmsRouterState.Start ? ServiceControllerStatus.Running : ServiceControllerStatus.Stopped; }
        }

        public static ServiceController[] GetServices()
        {
            return new[] { new ServiceController("TcSysSrv") };
        }
    }
}
