// The service that hosts one configured watcher (DirectoryWatcher.DirectoryWatcher of 022). The service
// manager starts it without arguments (sc create <name> binPath= <exe>), so it looks up its own service
// name by its process id and reads the configuration the admin tool (004) writes by default. Arguments
// (of Main or of the service start) give the service name and the configuration file instead.
using System.Diagnostics;
using System.Management;
using System.ServiceProcess;

namespace DirectoryWatcher.Service {
    public class WatcherHost : ServiceBase {
        public const string DefaultConfigPath = @"%ProgramData%\SOLROTIA Software\DirectoryWatcher\DirectoryWatcher.xml";
        private static string[] _mainArgs = new string[0];
        private DirectoryWatcher _watcher;

        public static void Main(string[] args) {
            _mainArgs = args;
            Run(new WatcherHost());
        }

        protected override void OnStart(string[] args) {
            if (args.Length == 0) args = _mainArgs;
            _watcher = new DirectoryWatcher(args.Length > 0 ? args[0] : OwnServiceName(), args.Length > 1 ? args[1] : DefaultConfigPath);
        }

        private static string OwnServiceName() {
            using (var searcher = new ManagementObjectSearcher("SELECT Name FROM Win32_Service WHERE ProcessId = " + Process.GetCurrentProcess().Id)) {
                foreach (ManagementObject service in searcher.Get()) return (string)service["Name"];
            }
            return "";
        }
    }
}
