/*
 * Runs configured jobs for files in one directory: once at startup, when a file system watcher
 * reports a change, or on a periodic rescan. The constructor loads the configuration and checks
 * the license, falling back to a time-limited key pair. It then picks the service entry whose name
 * matches, processes the files already there, and starts the watcher and/or timer as configured.
 * Every trigger ends in ExecuteEvent, which rechecks the license, applies the directory, hidden
 * and filter rules, and waits until the file can be opened exclusively before ExecuteJob runs the
 * job. If watcher setup or a timer scan fails, a fresh initialisation is scheduled two seconds
 * later.
 */
using System;
using System.IO;
using System.Timers;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
using SOLROTIA.FrameWork.Common;

namespace DirectoryWatcher {
    public class DirectoryWatcher {

        /// <summary>
        /// Trigger kinds. The first four share names and values with WatcherChangeTypes, so the
        /// handlers can parse e.ChangeType.ToString() into them. Initial and TimerElapsed are set
        /// only internally. The enum name becomes the job's trigger string.
        /// </summary>
        private enum DirectoryWatcherTypes {
            Changed = 4,
            Created = 1,
            Deleted = 2,
            Renamed = 8,
            Initial = 128,
            TimerElapsed = 256
        }

        /// <summary>
        /// Wait in milliseconds between attempts to open a locked file, used by both retry loops.
        /// </summary>
        private const int InaccessableBreak = 500;
        /// <summary>
        /// Configuration entry whose Name matches the service name; the directory, filter, timer
        /// settings and every job name come from here.
        /// </summary>
        private readonly WatcherService _config;
        private readonly License _license;
        /// <summary>
        /// Stays false when the license key fails; ExecuteEvent then rechecks the time-limited key
        /// before every job.
        /// </summary>
        private readonly bool _licenseOk;
        private FileSystemWatcher __fileSystemWatcher;
        private Timer __timer;
        private Timer __timerForReanimation;
        private Timer __timerForReanimationOfTimer;
        private string _ServiceName;
        private static NLog.Logger _Logger = NLog.LogManager.GetCurrentClassLogger();
        /// <summary>
        /// Each assignment moves the six handlers from the previous watcher to the new one, so a
        /// replaced watcher stops reporting into this instance. Removal works with freshly created
        /// delegates because delegate equality compares target and method.
        /// </summary>
        private FileSystemWatcher _fileSystemWatcher {
            get {
                return this.__fileSystemWatcher;
            }
            // Synchronized locks on this instance, so swaps from the error handler and the
            // reanimation timer happen one at a time.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                FileSystemEventHandler changedHandler = new FileSystemEventHandler(_fileSystemWatcher_Changed);
                FileSystemEventHandler createdHandler = new FileSystemEventHandler(_fileSystemWatcher_Created);
                FileSystemEventHandler deletedHandler = new FileSystemEventHandler(_fileSystemWatcher_Deleted);
                EventHandler disposedHandler = new EventHandler(_fileSystemWatcher_Disposed);
                RenamedEventHandler renamedHandler = new RenamedEventHandler(_fileSystemWatcher_Renamed);
                ErrorEventHandler errorHandler = new ErrorEventHandler(_fileSystemWatcher_Error);
                FileSystemWatcher fileSystemWatcher = this.__fileSystemWatcher;
                if (fileSystemWatcher != null)
                {
                    fileSystemWatcher.Changed -= changedHandler;
                    fileSystemWatcher.Created -= createdHandler;
                    fileSystemWatcher.Deleted -= deletedHandler;
                    fileSystemWatcher.Disposed -= disposedHandler;
                    fileSystemWatcher.Renamed -= renamedHandler;
                    fileSystemWatcher.Error -= errorHandler;
                }
                this.__fileSystemWatcher = value;
                fileSystemWatcher = this.__fileSystemWatcher;
                if (fileSystemWatcher != null)
                {
                    fileSystemWatcher.Changed += changedHandler;
                    fileSystemWatcher.Created += createdHandler;
                    fileSystemWatcher.Deleted += deletedHandler;
                    fileSystemWatcher.Disposed += disposedHandler;
                    fileSystemWatcher.Renamed += renamedHandler;
                    fileSystemWatcher.Error += errorHandler;
                }
            }
        }
        /// <summary>
        /// Same handler swap as the watcher property, for the rescan timer whose Elapsed runs
        /// _timer_Elapsed.
        /// </summary>
        private Timer _timer {
            get {
                return this.__timer;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                ElapsedEventHandler handler = _timer_Elapsed;
                Timer timer = this.__timer;
                if (timer != null)
                {
                    timer.Elapsed -= handler;
                }
                this.__timer = value;
                timer = this.__timer;
                if (timer != null)
                {
                    timer.Elapsed += handler;
                }
            }
        }
        /// <summary>
        /// Handler swap for the timer that retries InitFileSystemWacher.
        /// </summary>
        private Timer _timerForReanimation {
            get {
                return this.__timerForReanimation;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                ElapsedEventHandler handler = _timerForReanimation_Elapsed;
                Timer timer = this.__timerForReanimation;
                if (timer != null)
                {
                    timer.Elapsed -= handler;
                }
                this.__timerForReanimation = value;
                timer = this.__timerForReanimation;
                if (timer != null)
                {
                    timer.Elapsed += handler;
                }
            }
        }
        /// <summary>
        /// Handler swap for the timer that retries InitTimer.
        /// </summary>
        private Timer _timerForReanimationOfTimer {
            get {
                return this.__timerForReanimationOfTimer;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                ElapsedEventHandler handler = _timerForReanimationOfTimer_Elapsed;
                Timer timerForReanimationOfTimer = this.__timerForReanimationOfTimer;
                if (timerForReanimationOfTimer != null)
                {
                    timerForReanimationOfTimer.Elapsed -= handler;
                }
                this.__timerForReanimationOfTimer = value;
                timerForReanimationOfTimer = this.__timerForReanimationOfTimer;
                if (timerForReanimationOfTimer != null)
                {
                    timerForReanimationOfTimer.Elapsed += handler;
                }
            }
        }

        public static NLog.Logger Logger {
            get {
                return _Logger;
            }
        }

        public string ServiceName {
            get {
                return this._ServiceName;
            }
            set {
                this._ServiceName = value;
            }
        }

        public DirectoryWatcher(string serviceName, string configPath) {
            // Makes the service name available to NLog layouts for every log line in the process.
            NLog.GlobalDiagnosticsContext.Set("ServiceName", serviceName);
            this._licenseOk = false;
            // Creating the timers through the property setters attaches their Elapsed handlers,
            // but none is enabled yet, so nothing fires until InitTimer or a reanimation starts
            // one.
            this._timer = new System.Timers.Timer();
            this._timerForReanimation = new System.Timers.Timer();
            this._timerForReanimationOfTimer = new System.Timers.Timer();
            DirectoryWatcher.Logger.Debug("Sub new");
            try {
                DirectoryWatcher.Logger.Debug("Config: " + configPath);
                this.ServiceName = serviceName;
                WatcherServiceConfiguration serviceConfiguration = new WatcherServiceConfiguration();
                serviceConfiguration.Load(configPath);
                // Carries user settings over after an application update, then clears the flag so
                // this happens once.
                if (My.MySettings.Default.UpdateRequired) {
                    My.MySettings.Default.Upgrade();
                    My.MySettings.Default.UpdateRequired = false;
                }

                // The license is checked against a key derived from this computer and the stored
                // license setting.
                _license = new License(serviceConfiguration.ApplicationId, License.GetKey1ForComputer(false), WatcherServiceSettings.License, false);
                _licenseOk = _license.CheckLicenseKey();
                // Without a valid license, the stored Auth and Dev values feed the time-limited
                // check; if both are empty there is nothing to check and startup fails.
                if (!_licenseOk) {
                    string auth = WatcherServiceSettings.Auth;
                    string dev = My.MySettings.Default.Dev;
                    bool flag = true;
                    if (String.IsNullOrEmpty(auth) && String.IsNullOrEmpty(dev)) {
                        flag = false;
                    }
                    else {
                        _license.TimeBomb.Init(auth, dev, 5);
                        flag = _license.TimeBomb.Ok();
                    }
                    // On success the refreshed key pair is written back to both settings stores,
                    // so the next start and each ExecuteEvent recheck use the current values.
                    if (flag) {
                        WatcherServiceSettings.Auth = _license.TimeBomb.get_Key(1);
                        My.MySettings.Default.Dev = _license.TimeBomb.get_Key(2);
                        WatcherServiceSettings.Save();
                        My.MySettings.Default.Save();
                    }
                    else {
                        // Failure ends construction: "No License" when no license is stored,
                        // otherwise "Wrong License"; the catch below logs and rethrows.
                        if (String.IsNullOrEmpty(WatcherServiceSettings.License)) {
                            DirectoryWatcher.Logger.Debug("No License");
                            throw new ArgumentException("No License");
                        }
                        DirectoryWatcher.Logger.Debug("Wrong License");
                        throw new ArgumentException("Wrong License");
                    }
                }
                else if (!String.IsNullOrEmpty(My.MySettings.Default.Dev)) {
                    // With a valid license, the stored Dev value is cleared.
                    My.MySettings.Default.Dev = "";
                    My.MySettings.Default.Save();
                }
                // Names are compared case-insensitively; with duplicates the first entry wins, and
                // no match throws an ArgumentException without a message.
                IEnumerable<WatcherService> matchingServices = serviceConfiguration.Services.Where(ws => serviceName.Equals(ws.Name, StringComparison.OrdinalIgnoreCase));
                if (matchingServices.Count() > 0) {
                    this._config = matchingServices.First();
                }
                else
                    throw new ArgumentException();
                // Initial processing runs synchronously here, before the watcher exists, so
                // changes made during this scan are not reported by it; the timer likewise starts
                // only afterwards.
                this.ExecuteInitial();
                if (this._config.RunWatcher)
                    this.InitFileSystemWacher();
                if (this._config.RunTimer)
                    this.InitTimer();
            }
            catch (Exception ex) {
                // Any startup failure is logged and rethrown, so no partly built instance is
                // returned.
                ProjectData.SetProjectError(ex);
                DirectoryWatcher.Logger.Error(ex, ex.ToString());
                throw ex;
            }
        }

        /// <summary>
        /// Builds a new watcher for the configured directory and enables it. An ArgumentException,
        /// e.g. for a directory that does not exist, is logged and retried two seconds later; other
        /// exceptions propagate to the caller.
        /// </summary>
        private void InitFileSystemWacher() {
            try {
                NLog.Logger logger = DirectoryWatcher.Logger;
                logger.Debug("InitFileSystemWacher");
                logger.Debug("Service: " + this._config.Name);
                logger.Debug("Guid: " + this._config.Guid.ToString());
                logger.Debug("Description: " + this._config.Description);
                logger.Debug("Directory: " + this._config.Directory);
                logger.Debug("Recursive: " + this._config.Recursive.ToString());
                logger.Debug("InitialJob: " + this._config.JobInitial);
                logger.Debug("RunWatcher: " + this._config.RunWatcher.ToString());
                logger.Debug("JobOnCreated: " + this._config.JobOnCreated);
                logger.Debug("JobOnChanged: " + this._config.JobOnChanged);
                logger.Debug("JobOnDeleted: " + this._config.JobOnDeleted);
                logger.Debug("JobOnRename: " + this._config.JobOnRename);
                // Assigning through the property unhooks any previous watcher and hooks the
                // handlers to this one before events are enabled.
                this._fileSystemWatcher = new System.IO.FileSystemWatcher();
                System.IO.FileSystemWatcher fileSystemWatcher = this._fileSystemWatcher;
                fileSystemWatcher.Filter = "*.*";
                fileSystemWatcher.Path = this._config.Directory;
                // Only name changes and last-write changes raise events; attribute-only changes do
                // not.
                fileSystemWatcher.NotifyFilter = (NotifyFilters.FileName | NotifyFilters.LastWrite);
                // A 64 KB buffer queues more notifications before the watcher raises Error for an
                // overflow.
                fileSystemWatcher.InternalBufferSize = 65536;
                fileSystemWatcher.IncludeSubdirectories = this._config.Recursive;
                fileSystemWatcher.EnableRaisingEvents = true;
            }
            catch (ArgumentException ex) {
                ProjectData.SetProjectError(ex);
                DirectoryWatcher.Logger.Error<ArgumentException>(ex.ToString(), ex);
                this.ReanimateFileSystemWatcher();
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Created, Changed and Deleted follow the same path: four path parameters and the change
        /// type name parsed into the matching enum value.
        /// </summary>
        private void _fileSystemWatcher_Changed(object sender, System.IO.FileSystemEventArgs e) {
            List<object> jobParameter = this.CreateJobParameter(e.FullPath);
            this.ExecuteEvent(e.FullPath, (DirectoryWatcherTypes)Enum.Parse(typeof(DirectoryWatcherTypes), e.ChangeType.ToString()), jobParameter);
        }

        private void _fileSystemWatcher_Created(object sender, System.IO.FileSystemEventArgs e) {
            List<object> jobParameter = this.CreateJobParameter(e.FullPath);
            this.ExecuteEvent(e.FullPath, (DirectoryWatcherTypes)Enum.Parse(typeof(DirectoryWatcherTypes), e.ChangeType.ToString()), jobParameter);
        }

        private void _fileSystemWatcher_Deleted(object sender, System.IO.FileSystemEventArgs e) {
            List<object> jobParameter = this.CreateJobParameter(e.FullPath);
            this.ExecuteEvent(e.FullPath, (DirectoryWatcherTypes)Enum.Parse(typeof(DirectoryWatcherTypes), e.ChangeType.ToString()), jobParameter);
        }

        private void _fileSystemWatcher_Disposed(object sender, EventArgs e) {
            DirectoryWatcher.Logger.Log(NLog.LogLevel.Debug, "Disposed");
        }

        /// <summary>
        /// A rename to one of the listed extensions, from an extensionless name in the same folder,
        /// is handled as Changed. For example, "C:\in\A1B2C3" renamed to "C:\in\report.docx" runs
        /// JobOnChanged with the four path parameters only. All other renames run JobOnRename with
        /// the old full path appended as a fifth parameter.
        /// </summary>
        private void _fileSystemWatcher_Renamed(object sender, System.IO.RenamedEventArgs e) {
            // ToLower makes the comparison case-insensitive, so ".DOCX" qualifies.
            string extension = System.IO.Path.GetExtension(e.FullPath).ToLower();
            if (extension == ".xls" || extension == ".xlsx" || extension == ".doc" || extension == ".docx" || extension == ".ppt" || extension == ".pptx") {
                // Both conditions are required; a rename from a name that has an extension, or
                // from another folder, stays a normal rename.
                if (String.IsNullOrEmpty(System.IO.Path.GetExtension(e.OldFullPath)) && System.IO.Path.GetDirectoryName(e.OldFullPath).Equals(System.IO.Path.GetDirectoryName(e.FullPath), StringComparison.OrdinalIgnoreCase)) {
                    this.ExecuteEvent(e.FullPath, DirectoryWatcherTypes.Changed, this.CreateJobParameter(e.FullPath));
                    return;
                }
            }

            List<object> additionalParameter = new List<object> { e.OldFullPath };
            List<object> jobParameter = this.CreateJobParameter(e.FullPath, additionalParameter);
            this.ExecuteEvent(e.FullPath, (DirectoryWatcherTypes)Enum.Parse(typeof(DirectoryWatcherTypes), e.ChangeType.ToString()), jobParameter);
        }

        /// <summary>
        /// Logs the error and rebuilds the watcher; the property setter detaches the handlers from
        /// the failed one.
        /// </summary>
        private void _fileSystemWatcher_Error(object sender, System.IO.ErrorEventArgs e) {
            DirectoryWatcher.Logger.Log(NLog.LogLevel.Error, e.GetException().Message);
            this.InitFileSystemWacher();
        }

        /// <summary>
        /// Starts the rescan timer; the property assignment unhooks the handler from the previous
        /// timer.
        /// </summary>
        private void InitTimer() {
            NLog.Logger logger = DirectoryWatcher.Logger;
            logger.Debug("InitTimer");
            logger.Debug("Service: " + this._config.Name);
            logger.Debug("Guid: " + this._config.Guid.ToString());
            logger.Debug("Description: " + this._config.Description);
            logger.Debug("Directory: " + this._config.Directory);
            logger.Debug("Recursive: " + this._config.Recursive.ToString());
            logger.Debug("InitialJob: " + this._config.JobInitial);
            logger.Debug("RunTimer: " + this._config.RunTimer.ToString());
            logger.Debug("Intervall: " + this._config.Intervall.ToString());
            logger.Debug("JobOnTimer: " + this._config.JobOnTimer);
            this._timer = new System.Timers.Timer();
            System.Timers.Timer timer = this._timer;
            // Intervall is in seconds, so 30 gives 30000 ms. checked makes an overflowing value
            // throw OverflowException, and Timer rejects an interval of zero or below with an
            // ArgumentException; neither is caught here.
            timer.Interval = (double)checked(this._config.Intervall * 1000L);
            // AutoReset keeps the timer firing; _timer_Elapsed stops and restarts it around each
            // scan.
            timer.AutoReset = true;
            timer.Enabled = true;
            timer.Start();
        }

        /// <summary>
        /// Stopping before the scan and restarting after it prevents overlapping scans when one
        /// takes longer than the interval. If the scan throws, e.g. because the directory is gone,
        /// this timer stays stopped and InitTimer runs two seconds later to install a new one.
        /// </summary>
        private void _timer_Elapsed(object sender, System.Timers.ElapsedEventArgs e) {
            try {
                DirectoryWatcher.Logger.Debug("---------------------------------------------------------------");
                DirectoryWatcher.Logger.Debug(String.Format("Service: {0}", this._config.Name));
                DirectoryWatcher.Logger.Debug("Timer elapsed");
                this._timer.Stop();
                this.ProcessDirectory(this._config.Directory, DirectoryWatcherTypes.TimerElapsed);
                this._timer.Start();
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                DirectoryWatcher.Logger.Error(ex, ex.ToString());
                this.ReanimateTimer();
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Runs the event for every file in the directory, including subdirectories when Recursive
        /// is set, from a snapshot of the file list. A missing directory throws
        /// DirectoryNotFoundException: the constructor rethrows it, and the timer handler turns it
        /// into a reanimation.
        /// </summary>
        private void ProcessDirectory(string dirPath, DirectoryWatcherTypes type) {
            if (!System.IO.Directory.Exists(dirPath))
                throw new DirectoryNotFoundException(String.Format("Directory {0} does not exist.", dirPath));
            SearchOption searchOption;
            if (this._config.Recursive)
                searchOption = SearchOption.AllDirectories;
            else
                searchOption = SearchOption.TopDirectoryOnly;
            List<string> filePaths = new List<string>();
            filePaths.AddRange(System.IO.Directory.GetFiles(dirPath, "*.*", searchOption));
            long count = filePaths.Count;
            // Counting from 1 gives log lines such as "File 3/10"; the list index is index - 1.
            for (long index = 1; index <= count; index = checked(index + 1)) {
                string filePath = filePaths[checked((int)(index - 1L))];
                int iterationCount = 0;
                // A file deleted since the listing is skipped. A locked file is retried every 500
                // ms for as long as it stays locked, which holds up the rest of the scan.
                while (true) {
                    if (!File.Exists(filePath)) {
                        DirectoryWatcher.Logger.Info(String.Format("File {0} does not exist.", filePath));
                        break;
                    }
                    // ExecuteEvent repeats this check itself before applying the filter and
                    // running the job.
                    if (FileAccessable(filePath)) {
                        DirectoryWatcher.Logger.Info(String.Format("File {0}/{1}: {2}", index, count, filePath));
                        this.ExecuteEvent(filePath, type, this.CreateJobParameter(filePath));
                        break;
                    }
                    DirectoryWatcher.Logger.Warn(String.Format("File {0} is not accessable. Retry after {1} milliseconds. Iterationcount: {2}", filePath, InaccessableBreak, iterationCount));
                    iterationCount = checked(iterationCount + 1);
                    System.Threading.Thread.Sleep(InaccessableBreak);
                }
            }
        }

        /// <summary>
        /// A file counts as accessible when it can be opened for read and write with no sharing,
        /// meaning no other handle is open on it. IOException and its subtypes, such as a sharing
        /// violation, return false. Any other exception, e.g. UnauthorizedAccessException for a
        /// read-only file, returns true, so the caller runs the job instead of retrying.
        /// </summary>
        private bool FileAccessable(string filePath) {
            Stream stream = null;
            try {
                stream = new FileStream(filePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None);
                return true;
            }
            catch (FieldAccessException ex) {
                ProjectData.SetProjectError(ex);
                DirectoryWatcher.Logger.Log(NLog.LogLevel.Info, ex.Message);
                ProjectData.ClearProjectError();
                return false;
            }
            catch (FileLoadException ex) {
                ProjectData.SetProjectError(ex);
                DirectoryWatcher.Logger.Log(NLog.LogLevel.Info, ex.Message);
                ProjectData.ClearProjectError();
                return false;
            }
            catch (FileNotFoundException ex) {
                // A file removed in the meantime returns false; the caller's next loop pass sees
                // File.Exists fail and stops.
                ProjectData.SetProjectError(ex);
                DirectoryWatcher.Logger.Log(NLog.LogLevel.Info, ex.ToString());
                ProjectData.ClearProjectError();
                return false;
            }
            catch (IOException ex) {
                ProjectData.SetProjectError(ex);
                DirectoryWatcher.Logger.Log(NLog.LogLevel.Info, ex.Message);
                ProjectData.ClearProjectError();
                return false;
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                DirectoryWatcher.Logger.Log(NLog.LogLevel.Error, ex.ToString());
                ProjectData.ClearProjectError();
                return true;
            }
            finally {
                // The stream is closed in every case, so the probe leaves no handle open on the
                // file.
                stream?.Close();
            }
        }

        /// <summary>
        /// Central path for every trigger. Without a valid license it rechecks the time-limited key
        /// and saves the refreshed pair, or stops if the check fails. It then logs, drops excluded
        /// files, looks up the trigger's job and waits until the file can be opened. Exceptions are
        /// logged and swallowed, so watcher and timer callbacks keep running.
        /// </summary>
        private void ExecuteEvent(string filePath, DirectoryWatcherTypes type, List<object> parameter) {
            if (!this._licenseOk) {
                if (_license.TimeBomb.Ok()) {
                    WatcherServiceSettings.Auth = _license.TimeBomb.get_Key(1);
                    My.MySettings.Default.Dev = _license.TimeBomb.get_Key(2);
                    WatcherServiceSettings.Save();
                    My.MySettings.Default.Save();
                }
                else {
                    DirectoryWatcher.Logger.Error("Trial expired");
                    return;
                }
            }

            try {
                DirectoryWatcher.Logger.Debug("---------------------------------------------------------------");
                DirectoryWatcher.Logger.Debug("Service: " + this.ServiceName);
                DirectoryWatcher.Logger.Debug("Path: " + filePath);
                DirectoryWatcher.Logger.Debug("Type: " + type.ToString());
                // The log line reads like 0: "C:\in\a.txt"  1: "C:\in\" and so on.
                if (parameter != null) {
                    string logParameter = "";
                    int lastIndex = checked(parameter.Count - 1);
                    for (int Index = 0; Index <= lastIndex; Index = checked(Index + 1))
                        logParameter = logParameter + Index.ToString() + ": \"" + parameter[Index].ToString() + "\"  ";
                    DirectoryWatcher.Logger.Debug("Parameter: " + logParameter);
                }

                // Filtering comes after logging, so excluded files still appear in the debug log.
                if (!IsIncluded(filePath)) return;

                string job = GetJob(type);
                // A trigger with no configured job is ignored.
                if (String.IsNullOrEmpty(job)) return;

                int iterationCount = 0;
                while (true) {
                    // A deleted file cannot be opened, so delete jobs run at once, without the
                    // existence and lock checks.
                    if (type == DirectoryWatcherTypes.Deleted) {
                        this.ExecuteJob(job, type.ToString(), parameter);
                        break;
                    }
                    // A file that vanished before its job could start is skipped with an info
                    // message.
                    if (!File.Exists(filePath)) {
                        DirectoryWatcher.Logger.Info(String.Format("File {0} does not exist.", filePath));
                        break;
                    }
                    // A locked file is retried every 500 ms with no upper limit, and the calling
                    // watcher or timer thread waits meanwhile.
                    if (FileAccessable(filePath)) {
                        this.ExecuteJob(job, type.ToString(), parameter);
                        break;
                    }
                    DirectoryWatcher.Logger.Warn(String.Format("File {0} is not accessable. Retry after {1} milliseconds. Iterationcount: {2}", filePath, InaccessableBreak, iterationCount));
                    iterationCount = checked(iterationCount + 1);
                    System.Threading.Thread.Sleep(InaccessableBreak);
                }
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                DirectoryWatcher.Logger.Error(ex, ex.ToString());
                ProjectData.ClearProjectError();
            }
        }

        private List<object> CreateJobParameter(string filePath) {
            return this.CreateJobParameter(filePath, null);
        }
        /// <summary>
        /// Gives the full path, the directory with a trailing backslash, the name without extension
        /// and the extension with its dot, then any extras. For "C:\in\report.txt" this is
        /// "C:\in\report.txt", "C:\in\", "report", ".txt"; renames append the old path as a fifth
        /// item.
        /// </summary>
        private List<object> CreateJobParameter(string filePath, List<object> additionalparameter) {
            List<object> jobParameter = new List<object>() {
                filePath,
                Path.GetDirectoryName(filePath) + "\\",
                Path.GetFileNameWithoutExtension(filePath),
                Path.GetExtension(filePath)
            };
            if (additionalparameter != null)
                jobParameter.AddRange(additionalparameter);
            return jobParameter;
        }

        /// <summary>
        /// Maps the trigger to its configured job name; an unmatched value gives an empty string,
        /// which ExecuteEvent treats as no job.
        /// </summary>
        private string GetJob(DirectoryWatcherTypes type) {
            string job = String.Empty;
            switch (type) {
                case DirectoryWatcherTypes.Created:
                    job = this._config.JobOnCreated;
                    break;
                case DirectoryWatcherTypes.Deleted:
                    job = this._config.JobOnDeleted;
                    break;
                case DirectoryWatcherTypes.Renamed:
                    job = this._config.JobOnRename;
                    break;
                case DirectoryWatcherTypes.Changed:
                    job = this._config.JobOnChanged;
                    break;
                case DirectoryWatcherTypes.Initial:
                    job = this._config.JobInitial;
                    break;
                case DirectoryWatcherTypes.TimerElapsed:
                    job = this._config.JobOnTimer;
                    break;
            }
            return job;
        }

        /// <summary>
        /// A file passes when it is not a directory, not hidden, and its name matches at least one
        /// ';'-separated pattern.
        /// </summary>
        private bool IsIncluded(string filePath) {
            FileInfo fileInfo = new System.IO.FileInfo(filePath);
            // Pairing each attribute test with Exists means a path that no longer exists, as with
            // delete events, is never rejected by these two checks.
            if (fileInfo.Attributes.HasFlag(System.IO.FileAttributes.Directory) & fileInfo.Exists) {
                return false;
            }

            if (fileInfo.Attributes.HasFlag(System.IO.FileAttributes.Hidden) & fileInfo.Exists) {
                DirectoryWatcher.Logger.Debug(string.Format("File {0} ignored, it is hidden.", filePath));
                return false;
            }

            string filter = _config.Filter;
            // An empty filter string rejects every file; Filter is read without a null check.
            if (filter.Length == 0) {
                return false;
            }

            // Segments are wildcard patterns such as "*.txt;*.csv". An empty segment, e.g. from a
            // trailing ';', makes the pattern converter throw; ExecuteEvent logs that, and no job
            // runs for the file.
            List<string> filters = filter.Split(new char[]{';'}).ToList();
            string fileName = System.IO.Path.GetFileName(filePath);
            bool isIncluded = false;
            foreach (var pattern in filters) {
                // |= evaluates every pattern, even after one has matched.
                isIncluded |= Filter.FileNameMatchesFilter(fileName, pattern);
            }
            if (!isIncluded) {
                DirectoryWatcher.Logger.Info(string.Format("File {0} ignored, in cause of filter.", filePath));
            }
            return isIncluded;
        }

        /// <summary>
        /// Runs only when an initial job is configured; each existing file then goes through
        /// ExecuteEvent with the Initial trigger.
        /// </summary>
        private void ExecuteInitial() {
            if (!String.IsNullOrEmpty(this._config.JobInitial))
                this.ProcessDirectory(this._config.Directory, DirectoryWatcherTypes.Initial);
        }

        /// <summary>
        /// Loads the named job and runs it with the trigger name, e.g. "Created", and the
        /// parameters. A job with actions that could not be loaded is skipped and gives true; a run
        /// error is logged and gives false. The using block disposes the job in every case.
        /// </summary>
        private bool ExecuteJob(string job, string trigger, List<object> parameter) {
            using (QuateTor.Interop.Job loadedJob = new QuateTor.Interop.Job(true, "")) {
                loadedJob.Load(job, false);
                if (loadedJob != null && !loadedJob.HasNotLoadedActions()) {
                    DirectoryWatcher.Logger.Debug("Jobparameter - Start --------------------------------------");
                    foreach (object obj in parameter)
                        DirectoryWatcher.Logger.Debug(obj.ToString());
                    DirectoryWatcher.Logger.Debug("Jobparameter - End --------------------------------------");
                    try {
                        loadedJob.LogFileId = loadedJob.GetNewLogFileId("");
                        loadedJob.Trigger = trigger;
                        loadedJob.Parameter.AddRange(parameter);
                        QuateTor.Interop.Job.JobRunResult jobRunResult = loadedJob.Run();
                        // An error reported by the run is thrown so that the same catch logs it as
                        // any exception from Run.
                        if (jobRunResult.Error != null)
                            throw jobRunResult.Error;
                        return true;
                    }
                    catch (Exception ex) {
                        ProjectData.SetProjectError(ex);
                        DirectoryWatcher.Logger.Error(ex, ex.ToString());
                        ProjectData.ClearProjectError();
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Schedules one InitFileSystemWacher call two seconds later; the new timer replaces any
        /// earlier one, whose handler is detached.
        /// </summary>
        private void ReanimateFileSystemWatcher() {
            this._timerForReanimation = new System.Timers.Timer();
            System.Timers.Timer timerForReanimation = this._timerForReanimation;
            timerForReanimation.Interval = 2000.0;
            timerForReanimation.Enabled = true;
            timerForReanimation.Start();
        }

        /// <summary>
        /// Stopping first makes the auto-resetting timer fire once, and a failure to stop is
        /// ignored so the retry still happens. If InitFileSystemWacher fails again with an
        /// ArgumentException, it schedules another attempt, so retries repeat every two seconds
        /// until the directory is usable.
        /// </summary>
        private void _timerForReanimation_Elapsed(object sender, ElapsedEventArgs e) {
            try {
                this._timerForReanimation.Stop();
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            DirectoryWatcher.Logger.Warn("Try to reanimate FileSystemWatcher");
            this.InitFileSystemWacher();
        }

        /// <summary>
        /// Same pattern as ReanimateFileSystemWatcher, for the rescan timer.
        /// </summary>
        private void ReanimateTimer() {
            this._timerForReanimationOfTimer = new System.Timers.Timer();
            System.Timers.Timer timerForReanimationOfTimer = this._timerForReanimationOfTimer;
            timerForReanimationOfTimer.Interval = 2000.0;
            timerForReanimationOfTimer.Enabled = true;
            timerForReanimationOfTimer.Start();
        }

        /// <summary>
        /// Stops this timer so it fires once, then rebuilds the rescan timer; InitTimer schedules
        /// no further retry if it fails.
        /// </summary>
        private void _timerForReanimationOfTimer_Elapsed(object sender, ElapsedEventArgs e) {
            try {
                this._timerForReanimationOfTimer.Stop();
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            DirectoryWatcher.Logger.Warn("Try to reanimate Timer");
            this.InitTimer();
        }
    }
}
