using HMI.Core.Logging;
using System;
using System.Diagnostics;
using System.Reflection;
using System.Windows;
using System.Windows.Threading;

namespace HMI.UI.CP
{
    /// <summary>
    /// Interaction logic for App.xaml
    /// </summary>
    public partial class App : Application
    {
        private MainWindow mainWindow;
        private Log4NetLogger logger;

        /// <summary>
        /// Application start
        /// </summary>
        protected override void OnStartup(StartupEventArgs e)
        {
            bool stop = false;  //close other running instances if started with parameter /stop
            // The logger is created before the arguments are parsed so that every later step can
            // write to it.
            logger = new Log4NetLogger("ConfigLogger.xml");

            if (e.Args.Length > 0)
            {
                foreach (string arg in e.Args)
                {
                    // Switches match regardless of case; unknown arguments are ignored.
                    switch (arg.ToLower())
                    {
                        case "/stop":
                            stop = true;
                            break;
                        case "/debug":
                            debugMode = true;
                            break;
                        default:
                            break;
                    }
                }
            }

            // Startup steps are logged only with /debug, so debugMode must be set before these
            // calls.
            if (debugMode) logger.Write("***** Application started *****");

            // The result is only logged, even without /debug; the decision to stop is made below.
            if (AlreadyRunning())
                logger.Write("Method:OnStartup, Application is already running!");

            Process current = Process.GetCurrentProcess();

            // More than one process with this name means another copy is running; this copy then
            // shuts down without opening a window, whether or not /stop was given.
            if (Process.GetProcessesByName(current.ProcessName).Length > 1)
            {
                for (int i = 0; i < e.Args.Length; i++)
                {
                    if (stop == true)
                    {
                        //close processes with the same name as current
                        CloseProcWithSameName(current);
                    }
                }
                if (debugMode) logger.Write("Method:OnStartup, Application is already running.");
                // Shutdown raises Exit; mainWindow is still null here, so Application_Exit closes
                // nothing.
                Application.Current.Shutdown();
            }
            else
            {
                if (debugMode) logger.Write("Method:OnStartup, MainWindow initialization start");
                this.mainWindow = new MainWindow(logger, debugMode);
                if (debugMode) logger.Write("Method:OnStartup, MainWindow initialization finished");
                this.mainWindow.Show();
                if (debugMode) logger.Write("Method:OnStartup, MainWindow show finished");

                // base.OnStartup runs only when the main window was opened.
                base.OnStartup(e);
            }
        }

        private void Application_Exit(object sender, ExitEventArgs e)
        {

            if (debugMode) logger.Write("Method:Application_Exit, MainWindow is closing");
            // mainWindow stays null when startup stopped because another copy was running.
            if (this.mainWindow != null)
                this.mainWindow.Close();

        }

        private void Application_SessionEnding(object sender, SessionEndingCancelEventArgs e)
        {
            if (debugMode) logger.Write("Method:Application_SessionEnding, MainWindow is closing");
            if (this.mainWindow != null)
                this.mainWindow.Close();

        }
        private bool debugMode = false; //use debug mode if started with parameter /debug

        /// <summary>
        /// Close processes with the same name as the given one
        /// </summary>
        /// <param name="currentProc">process info of a concrete process</param>
        private void CloseProcWithSameName(Process currentProc)
        {
            Process[] processes;

            processes = Process.GetProcessesByName(currentProc.ProcessName);

            foreach (Process Proc in processes)
            {
                // Skips this process so it never closes itself.
                if (Proc.Id != currentProc.Id)
                {
                    // CloseMainWindow only asks the window to close; the process can still be
                    // running after it returns.
                    Proc.CloseMainWindow();
                }
            }

            // Gives the other copies half a second to react to the close request before any still
            // running are killed.
            System.Threading.Thread.Sleep(500);

            // Reads the list again so that copies which already exited are not touched.
            processes = Process.GetProcessesByName(currentProc.ProcessName);

            foreach (Process Proc in processes)
            {
                if (Proc.Id != currentProc.Id)
                {
                    // A copy can exit between listing and this check, so Kill is called only on
                    // processes still running.
                    if (Proc.HasExited == false)
                        Proc.Kill();

                }
            }
        }

        /// <summary>
        /// Check, whether application is already running with name and location
        /// </summary>
        private static bool AlreadyRunning()
        {
            // This is the current process
            Process current = Process.GetCurrentProcess();

            // This list contains all of those having same name as current
            Process[] processes_by_name = Process.GetProcessesByName(current.ProcessName);

            // Let's find the one that has our path and name and is already running
            foreach (Process proc in processes_by_name)
            {
                if (proc.Id != current.Id)
                {
                    if (Assembly.GetExecutingAssembly().Location.
                         Replace("/", @"\") == current.MainModule.FileName)
                    {
                        return true;
                    }
                }
            }
            return false;
        }
    }
}
