// Stand-in for the Windows service control manager (System.ServiceProcess), whose Mono version
// throws NotImplementedException on Linux. It keeps only the members ScanGW calls, over a table of
// installed services: one file <name>.service (key=value lines: DisplayName, BinPath, StartType,
// Reset, FailureActions) and, while it runs, <name>.pid in the folder that SCANGW_SERVICES names
// (else ~/.scangw/services). The sc.exe stand-in beside it writes the same table.
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;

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
        Paused = 7,
    }

    public class ServiceBase : Component
    {
        private readonly ManualResetEvent stopped = new ManualResetEvent(false);
        private EventLog eventLog;

        public string ServiceName { get; set; }

        public EventLog EventLog => eventLog ?? (eventLog = new EventLog());

        protected virtual void OnStart(string[] args) { }

        protected virtual void OnStop() { }

        public void Stop()
        {
            if (stopped.WaitOne(0)) return;
            OnStop();
            stopped.Set();
        }

        /// <summary>
        /// The host's part: OnStart with the process's own arguments (the service name), then
        /// it runs until Stop or a termination signal, then OnStop.
        /// </summary>
        public static void Run(ServiceBase[] services)
        {
            var args = Environment.GetCommandLineArgs().Skip(1).ToArray();
            foreach (var service in services)
                service.OnStart(args);
            var signals = new[] {
                new Mono.Unix.UnixSignal(Mono.Unix.Native.Signum.SIGTERM),
                new Mono.Unix.UnixSignal(Mono.Unix.Native.Signum.SIGINT) };
            while (!services.All(s => s.stopped.WaitOne(0)) && !signals.Any(s => s.IsSet))
                Mono.Unix.UnixSignal.WaitAny(signals, 200);
            foreach (var service in services)
                service.Stop();
        }
    }

    public class ServiceController : Component
    {
        public static string Table
            => Environment.GetEnvironmentVariable("SCANGW_SERVICES") is string folder && folder != ""
                ? folder
                : Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".scangw", "services");

        // The manager holds the services it started, and so their input stays open.
        private static readonly List<Process> started = new List<Process>();

        public ServiceController(string name)
        {
            ServiceName = name;
        }

        public string ServiceName { get; }

        private string File(string extension) => Path.Combine(Table, ServiceName + extension);

        private Dictionary<string, string> Entry()
        {
            if (!System.IO.File.Exists(File(".service")))
                throw new InvalidOperationException($"Service {ServiceName} was not found on computer '.'.");
            return System.IO.File.ReadAllLines(File(".service")).Where(l => l.Contains("="))
                .ToDictionary(l => l.Substring(0, l.IndexOf('=')), l => l.Substring(l.IndexOf('=') + 1));
        }

        public string DisplayName => Entry().TryGetValue("DisplayName", out var name) && name != "" ? name : ServiceName;

        public static ServiceController[] GetServices()
            => Directory.Exists(Table)
                ? Directory.GetFiles(Table, "*.service").OrderBy(f => f)
                    .Select(f => new ServiceController(Path.GetFileNameWithoutExtension(f))).ToArray()
                : new ServiceController[0];

        private Process Running()
        {
            Entry();
            try
            {
                var process = Process.GetProcessById(int.Parse(System.IO.File.ReadAllText(File(".pid")).Trim()));
                return process.HasExited ? null : process;
            }
            catch (Exception)
            {
                return null;
            }
        }

        public ServiceControllerStatus Status => Running() is null ? ServiceControllerStatus.Stopped : ServiceControllerStatus.Running;

        /// <summary>
        /// Launches BinPath with the service name as its argument and standard input redirected,
        /// as a service manager would. Under Mono BinPath is the runtime (mono-sgen), which then
        /// runs the program that installed the service: this one.
        /// </summary>
        public void Start()
        {
            if (Running() != null)
                throw new InvalidOperationException($"An instance of the service {ServiceName} is already running.");
            var binPath = Entry()["BinPath"].Trim('"');
            var arguments = "\"" + ServiceName + "\"";
            if (Path.GetFileName(binPath).StartsWith("mono"))
                arguments = "\"" + Assembly.GetEntryAssembly().Location + "\" " + arguments;
            var process = Process.Start(new ProcessStartInfo(binPath, arguments) { UseShellExecute = false, RedirectStandardInput = true });
            started.Add(process);
            System.IO.File.WriteAllText(File(".pid"), process.Id.ToString());
        }

        public void Stop()
        {
            var process = Running();
            if (process is null)
                throw new InvalidOperationException($"The service {ServiceName} has not been started.");
            Mono.Unix.Native.Syscall.kill(process.Id, Mono.Unix.Native.Signum.SIGTERM);
            process.WaitForExit(30000);
        }
    }
}
