/*
 * Tests the directory watcher's engine in two ways. One test saves a watcher configuration and
 * requires the constructor to refuse it with a licence error, and no job output may appear for a
 * dropped file. The other test builds the watcher without its constructor, sets its private fields
 * by reflection and starts its private file watcher and timer, then reads the lines the jobs
 * append. The constructor gives each test its own temporary folder with an "in" subfolder, and
 * Dispose deletes that folder again.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Threading;
using Xunit;

namespace DirectoryWatcher.Tests {
    /// <summary>The watch engine of the watcher service: its licence check, and behind it file events and the timer running a job.</summary>
    public class WatcherTests : IDisposable {
        /// <summary>
        /// The GUID in "N" format is 32 hex digits without hyphens, so repeated runs do not share a
        /// folder.
        /// </summary>
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "watcher-tests-" + Guid.NewGuid().ToString("N"));

        public WatcherTests() {
            Directory.CreateDirectory(Path.Combine(_dir, "in"));
            // The licence file exists (as after the admin's first start), so the settings are not created here.
            string settings = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SOLROTIA Software", "DirectoryWatcher", "DirectoryWatcher.config");
            // An existing settings file is left untouched; the file is written only when it is
            // missing.
            if (!File.Exists(settings)) {
                Directory.CreateDirectory(Path.GetDirectoryName(settings));
                File.WriteAllText(settings, "<?xml version=\"1.0\" encoding=\"utf-8\"?><configuration><appSettings><add key=\"License\" value=\"\" /></appSettings></configuration>");
            }
            // The engine folder as the editor's start records it (QuateTor.Interop.config), where the watcher's quiet 035 finds the engine.
            Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QuateTor.Lib.dll")).GetType("QuateTor.QuateTorConfiguration").GetMethod("UpdateInteropPath").Invoke(null, new object[] { "" });
        }

        public void Dispose() {
            // The folder is deleted recursively, and any failure is caught so that cleanup cannot
            // fail a test.
            try { Directory.Delete(_dir, true); } catch { }
        }

        /// <summary>A job writing "trigger parameter" lines, one per job parameter, to out.</summary>
        private string Job(string name, string output) {
            // The job has two actions. Action 1 loops over %PARAMETER% into %P%, and its child,
            // action 2, appends "%TRIGGER% %P%" plus a line break to the output file, so the
            // output gets one line per parameter.
            string file = Path.Combine(_dir, name + ".dpsjob");
            File.WriteAllText(file, "<?xml version=\"1.0\" encoding=\"UTF-8\"?><SOLROTIAJob JobName=\"\" Culture=\"en-US\" Version=\"7\">" +
                "<Action><ID>1</ID><Parent></Parent><Title>Each</Title><Enabled>True</Enabled><IgnoreError>False</IgnoreError><AssemblyName>QuateTor.Actions.Common</AssemblyName><ActionType>ForEachList</ActionType>" +
                "<ActionGuid>{67AFFEBA-22BB-4D7B-936D-ECCE76C3DB9E}</ActionGuid><Properties><Liste>%PARAMETER%</Liste><Variable>%P%</Variable></Properties></Action>" +
                "<Action><ID>2</ID><Parent>1</Parent><Title>Write</Title><Enabled>True</Enabled><IgnoreError>False</IgnoreError><AssemblyName>QuateTor.Actions.Common</AssemblyName><ActionType>WriteFile</ActionType>" +
                "<ActionGuid>{6426B5EC-DA7D-469E-9CD3-63A91269747B}</ActionGuid><Properties><FilePath>" + output + "</FilePath><Text>%TRIGGER% %P%</Text><Append>True</Append><LineBreak>True</LineBreak></Properties></Action></SOLROTIAJob>");
            return file;
        }

        /// <summary>
        /// Polls up to 150 times at 200 ms each, about 30 seconds in all. It returns as soon as the
        /// file has at least the requested number of lines.
        /// </summary>
        private static string[] WaitForLines(string file, int count) {
            for (int i = 0; i < 150; i++) {
                if (File.Exists(file)) {
                    // An IOException while the job is still writing the file is caught, and the
                    // next poll tries again.
                    try {
                        var lines = File.ReadAllLines(file);
                        if (lines.Length >= count) return lines;
                    } catch (IOException) { }
                }
                Thread.Sleep(200);
            }
            // On timeout it returns whatever lines exist, or an empty array if there is no file,
            // so the assertion shows the actual result.
            return File.Exists(file) ? File.ReadAllLines(file) : new string[0];
        }

        [Fact]
        public void WithoutLicenceTheServiceDoesNotStart() {
            var config = new WatcherServiceConfiguration();
            config.Services.Add(new WatcherService { Name = "Inbox", Directory = Path.Combine(_dir, "in"), RunWatcher = true, JobOnCreated = Job("created", Path.Combine(_dir, "out.txt")) });
            string file = Path.Combine(_dir, "watchers.xml");
            config.Save(file);

            // The constructor must throw an ArgumentException whose message mentions "License".
            var ex = Assert.Throws<ArgumentException>(() => new DirectoryWatcher("inbox", file));
            Assert.Contains("License", ex.Message);
            // After a file is dropped, the 1.5 second wait must pass with no output file, which
            // shows that no watcher is running.
            File.WriteAllText(Path.Combine(_dir, "in", "a.txt"), "x");
            Thread.Sleep(1500);
            Assert.False(File.Exists(Path.Combine(_dir, "out.txt")));
        }

        /// <summary>Behind the licence check: the engine as the service runs it once licensed.</summary>
        [Fact]
        public void DroppedFileAndTimerRunTheirJobsWithTheFile() {
            string inbox = Path.Combine(_dir, "in");
            string created = Path.Combine(_dir, "created.txt"), timed = Path.Combine(_dir, "timed.txt");
            // Filter "*.txt" limits which files start jobs. Both the created job and the timer job
            // (Intervall 1) write to their own files.
            var service = new WatcherService { Directory = inbox, Filter = "*.txt", RunWatcher = true, JobOnCreated = Job("created", created), RunTimer = true, Intervall = 1, JobOnTimer = Job("timer", timed) };
            // GetUninitializedObject skips the constructor and its licence check; the two Set
            // calls then supply the configuration and the licence flag directly.
            var watcher = (DirectoryWatcher)FormatterServices.GetUninitializedObject(typeof(DirectoryWatcher));
            Set(watcher, "_config", service);
            Set(watcher, "_licenseOk", true);
            Call(watcher, "InitFileSystemWacher");

            // skip.dat does not match the filter, so it must add no lines to the created output.
            File.WriteAllText(Path.Combine(inbox, "skip.dat"), "filtered out");
            string dropped = Path.Combine(inbox, "order.txt");
            File.WriteAllText(dropped, "x");
            var lines = WaitForLines(created, 4);
            // For in\order.txt the trigger name is "Created", and the four parameters are the full
            // path, the folder with a trailing backslash, the name without extension and the
            // extension.
            Assert.Equal(new[] { "Created " + dropped, "Created " + inbox + "\\", "Created order", "Created .txt" }, lines);

            Call(watcher, "InitTimer");
            lines = WaitForLines(timed, 4);
            ((System.Timers.Timer)Get(watcher, "__timer")).Stop();
            ((FileSystemWatcher)Get(watcher, "__fileSystemWatcher")).EnableRaisingEvents = false;
            // The timer job's first line must name the dropped file, and no line may mention
            // skip.dat.
            Assert.Equal("TimerElapsed " + dropped, lines.First());
            Assert.DoesNotContain(lines, l => l.Contains("skip.dat"));
        }

        private static void Set(object o, string field, object value) {
            // If no field has this name, GetField returns null and SetValue throws a
            // NullReferenceException.
            o.GetType().GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).SetValue(o, value);
        }

        private static object Get(object o, string field) {
            return o.GetType().GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);
        }

        private static void Call(object o, string method) {
            // Only parameterless, non-public instance methods can be called this way.
            o.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(o, null);
        }
    }
}
