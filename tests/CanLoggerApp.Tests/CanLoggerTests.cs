using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using CANLib;
using ConfXMLFileDef;
using KvaserCANLib;
using Microsoft.Win32;
using PeakCANLib;
using SoftingCANLib;
using ViewList;
using Xunit;

namespace CanLoggerApp.Tests
{
    public class CanLoggerTests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "canlogger-" + Guid.NewGuid().ToString("N"));

        public CanLoggerTests()
        {
            Directory.CreateDirectory(_dir);
        }

        public void Dispose()
        {
            Directory.Delete(_dir, true);
        }

        // A key imported as Import License stores it is refused by the licence check, and logging
        // to file stays off however it is asked for: the Logging menu's switch, the LoggingToFile
        // property and a project with logging active.
        [Fact]
        public void StoredLicenseKeyIsRefusedAndLoggingStaysOff()
        {
            string valueName = null;
            try
            {
                using (var form = new AddLicenseKey())
                {
                    typeof(AddLicenseKey).GetProperty("LICENSE", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(form, "  TEST-KEY-0001  ");
                    typeof(AddLicenseKey).GetMethod("btnOK_Click", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { null, EventArgs.Empty });
                    Assert.Equal(DialogResult.OK, form.DialogResult);
                }
                using (RegistryKey keys = Registry.CurrentUser.OpenSubKey(AddLicenseKey.LicensesRegistryKey))
                {
                    valueName = keys.ValueCount.ToString();
                    Assert.Equal("TEST-KEY-0001", keys.GetValue(valueName));
                }

                using (var window = new MainWindow())
                {
                    ToolStripMenuItem loggingSwitch = window.Get<ToolStripMenuItem>("ui_loggingEnabledMenuItem");
                    Assert.False(loggingSwitch.Enabled);
                    Assert.Equal("No license", window.Get<ToolStripStatusLabel>("toolStripStatusLabelLicenseState").Text);

                    window.Form.LoggingToFile = true;
                    Assert.False(window.Form.LoggingToFile);

                    string project = Path.Combine(_dir, "logging.cantrace");
                    window.Form.SaveXmlFile(project);
                    File.WriteAllText(project, File.ReadAllText(project).Replace("<logging_active>false</logging_active>", "<logging_active>true</logging_active>"));
                    window.Form.OpenXmlFile(project);
                    Assert.True(window.Get<cantrace_config>("_config").log.LoggingActive);
                    Assert.False(window.Form.LoggingToFile);
                    Assert.False(loggingSwitch.Enabled);
                }
            }
            finally
            {
                if (valueName != null)
                {
                    using (RegistryKey keys = Registry.CurrentUser.OpenSubKey(AddLicenseKey.LicensesRegistryKey, true))
                    {
                        keys.DeleteValue(valueName);
                    }
                }
            }
        }

        // Logging Settings takes the trace file but leaves logging off without a licence. Behind
        // the licence check (the Logging switch then on), going on bus with the log player writes
        // each played frame to that file, as ASC or CSV by its extension.
        [Theory]
        [InlineData("trace.asc", @"^\s*[\d.]+\s+\d+\s+100\s+Rx\s+d\s+8\s")]
        [InlineData("trace.csv", @"^[\d.]+,\d+,(0x)?100,")]
        public void PlayedFileIsLoggedBehindTheLicenseCheck(string fileName, string frame100)
        {
            using (var window = new MainWindow())
            {
                window.UseDevices(MainWindow.Player());
                MainWindow.Answer<FileSettingsForm>(dialog =>
                {
                    dialog.LoggingActive.Checked = true;
                    MainWindow.Control<TextBox>(dialog, "ui_fileNameTextBox").Text = Path.Combine(_dir, fileName);
                    MainWindow.Control<CheckBox>(dialog, "ui_overwriteCheckBox").Checked = true;
                    MainWindow.Control<Button>(dialog, "ui_okButton").PerformClick();
                });
                window.Call("LogSettingsMenu_Click", window.Form, EventArgs.Empty);
                LoggingSettings log = window.Get<cantrace_config>("_config").log;
                Assert.Equal(Path.Combine(_dir, fileName), log.UserSelectedFileName);
                Assert.True(log.LoggingActive);
                Assert.False(window.Form.LoggingToFile);
                ToolStripMenuItem loggingSwitch = window.Get<ToolStripMenuItem>("ui_loggingEnabledMenuItem");
                Assert.False(loggingSwitch.Enabled);

                loggingSwitch.Checked = true;

                window.PlayToEnd();

                Assert.Equal(-1, log.Handle);
                string[] lines = File.ReadAllLines(Path.Combine(_dir, fileName));
                Assert.Equal(200, lines.Count(l => Regex.IsMatch(l, frame100, RegexOptions.IgnoreCase)));
            }
        }

        // Logging Settings with no file name answers OK with its own warning and keeps the
        // settings; the dialog is disposed once closed.
        [Fact]
        public void LoggingSettingsWarnOfAnEmptyFileNameAndAreDisposed()
        {
            using (var window = new MainWindow())
            {
                LoggingSettings log = window.Get<cantrace_config>("_config").log;
                string fileName = log.UserSelectedFileName;
                FileSettingsForm shown = null;
                Form warning = null;
                var timer = new System.Windows.Forms.Timer { Interval = 50 };
                timer.Tick += (sender, e) =>
                {
                    warning = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Text == "Logging Settings" && !(f is FileSettingsForm));
                    if (warning != null)
                    {
                        timer.Stop();
                        warning.Close();
                    }
                };
                MainWindow.Answer<FileSettingsForm>(dialog =>
                {
                    shown = dialog;
                    MainWindow.Control<TextBox>(dialog, "ui_fileNameTextBox").Text = "";
                    timer.Start();
                    MainWindow.Control<Button>(dialog, "ui_okButton").PerformClick();
                    MainWindow.Control<Button>(dialog, "ui_cancelButton").PerformClick();
                });
                window.Call("LogSettingsMenu_Click", window.Form, EventArgs.Empty);
                Assert.NotNull(warning);
                Assert.Equal(fileName, log.UserSelectedFileName);
                Assert.True(shown.IsDisposed);
            }
        }

        // The tab's script runs on bus with CANtraceAPI and CanMsg in its scope: its receive
        // function gets each played frame and answers each 0x100 on an adapter channel, whose
        // echo reaches receive as well. A faulty script shows its error with the tab's line.
        [Fact]
        public void ScriptReceivesEachFrameAndSendsThroughTheApi()
        {
            using (var window = new MainWindow())
            {
                IDevice adapter = KvaserDriver.Instance.getDeviceList().First();
                adapter.isActive = true;
                adapter.SoftwareChannel = 1;
                window.UseDevices(MainWindow.Player(), adapter);
                TextBox script = window.Get<TextBox>("ScriptTextBox");
                script.Text = string.Join(Environment.NewLine,
                    "received = []",
                    "def receive(msg):",
                    "    received.append(msg.Id)",
                    "    if msg.Id == 0x100:",
                    "        answer = CanMsg()",
                    "        answer.Id = 0x7AB",
                    "        answer.Dlc = 1",
                    "        answer.Data[0] = msg.Data[0]",
                    "        CANtraceAPI.Send(1, answer)");

                window.PlayToEnd();

                var received = ((System.Collections.IEnumerable)window.Get<Microsoft.Scripting.Hosting.ScriptScope>("_scriptScope")
                    .GetVariable("received")).Cast<object>().Select(Convert.ToInt32).ToList();
                Assert.Equal(200, received.Count(id => id == 0x100));
                Assert.Equal(100, received.Count(id => id == 0x200));
                Assert.Equal(200, received.Count(id => id == 0x7AB));

                script.Text = "x = 1" + Environment.NewLine + "y = (";
                window.Call("StartScript");
                Assert.StartsWith("Error: line 2:", window.Get<ToolStripStatusLabel>("toolStripStatusLabelScriptingState").Text);
            }
        }

        // Frames an adapter brings in while paused wait whole in the pause buffer, though the
        // Kvaser driver clears its frame object after each one, and reach the trace on resume.
        [Fact]
        public void AdaptersFramesWaitWholeWhilePaused()
        {
            using (var window = new MainWindow())
            {
                List<IDevice> adapters = OnBus(window, KvaserDriver.Instance.getDeviceList());
                window.Call("PauseTrace");
                var frame = new CanMessageData { CanId_32bit = 0x123, Dlc = 2, SoftwareChannel = 1 };
                frame.CanData[1] = 0x45;
                adapters[0].SendCan(frame);
                Queue<CanMessageData> paused = window.Get<Queue<CanMessageData>>("_pauseBuffer");
                Pump(() => paused.Count == 2);
                Assert.Equal(new[] { "1 123 Tx 0045", "2 123 Rx 0045" }, Lines(paused));
                window.Call("ResumeTrace");
                Assert.Equal(new[] { "1 123 Tx 0045", "2 123 Rx 0045" }, TraceLines(window));
                window.Call("GoOffBus");
            }
        }

        // Frames a script sends at its top level are seen on the channel they are sent on: on
        // Softing, which drops what comes in before a channel listens, and on Peak, whose echo
        // comes back from the send itself. Frames received before the script has run wait for
        // its receive function.
        [Theory]
        [InlineData("Softing")]
        [InlineData("Peak")]
        public void ScriptsFirstFramesAreSeenOnTheirChannel(string vendor)
        {
            using (var window = new MainWindow())
            {
                window.Get<TextBox>("ScriptTextBox").Text = string.Join(Environment.NewLine,
                    "for i in range(2):",
                    "    m = CanMsg()",
                    "    m.Id = 0x300 + i",
                    "    m.Dlc = 1",
                    "    CANtraceAPI.Send(2, m)",
                    "from System.Threading import Thread",
                    "Thread.Sleep(300)",
                    "received = []",
                    "def receive(msg):",
                    "    if not msg.IsTxAck:",
                    "        received.append(msg.Id)");
                OnBus(window, vendor == "Softing" ? SoftingDriver.Instance.getDeviceList() : PeakDriver.Instance.getDeviceList());
                Pump(() => TraceLines(window).Count == 4);
                Assert.Equal(new[] { "1 300 Rx 00", "1 301 Rx 00", "2 300 Tx 00", "2 301 Tx 00" }, TraceLines(window));
                var received = ((System.Collections.IEnumerable)window.Get<Microsoft.Scripting.Hosting.ScriptScope>("_scriptScope")
                    .GetVariable("received")).Cast<object>().Select(Convert.ToInt32);
                Assert.Equal(new[] { 0x300, 0x301 }, received);
                window.Call("GoOffBus");
            }
        }

        /// <summary>
        /// Puts an adapter's first two channels on software channels 1 and 2 and goes on bus as
        /// Start does.
        /// </summary>
        private static List<IDevice> OnBus(MainWindow window, List<IDevice> found)
        {
            List<IDevice> adapters = found.Take(2).ToList();
            for (int i = 0; i < adapters.Count; i++)
            {
                adapters[i].isActive = true;
                adapters[i].SoftwareChannel = i + 1;
            }
            window.UseDevices(new UnAssignedDevice(), adapters[0], adapters[1]);
            // The views of the tabs shown take the frames, as once the window has loaded.
            window.Call("SwitchTab");
            window.Call("GoOnOffBus_Click", window.Form, EventArgs.Empty);
            return adapters;
        }

        private static void Pump(Func<bool> done)
        {
            var watch = System.Diagnostics.Stopwatch.StartNew();
            while (!done() && watch.Elapsed < TimeSpan.FromSeconds(10))
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
        }

        /// <summary>
        /// Frames as "channel id direction data", sorted.
        /// </summary>
        private static List<string> Lines(IEnumerable<CanMessageData> frames)
        {
            return frames.Select(f => f.SoftwareChannel + " " + f.CanId_32bit.ToString("X") + " " + f.TXRX + " "
                + string.Concat(f.CanData.Take((int)f.Dlc).Select(b => b.ToString("X2")))).OrderBy(l => l).ToList();
        }

        private static List<string> TraceLines(MainWindow window)
        {
            object trace = window.Get<object>("ui_TraceListView");
            var buffer = (ViewListBuffer)typeof(ViewListControl).GetField("_viewListBuffer", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(trace);
            lock (buffer)
            {
                return Lines(Enumerable.Range(0, buffer.RowCount).Select(i => (CanMessageData)buffer.GetDataAt(i, false)));
            }
        }

        // A tab floated in its own window and a split layout are saved with the project and come
        // back when it is opened again.
        [Fact]
        public void FloatingLayoutComesBackWithTheProject()
        {
            using (var window = new MainWindow())
            {
                TabPage statistics = window.Get<TabPage>("ui_tabStatistic");
                TabPage scripting = window.Get<TabPage>("ui_tabScripting");
                TabGrid grid = window.Get<TabGrid>("_tabGrid");
                TabFloatManager floating = window.Get<TabFloatManager>("_floatManager");
                grid.SetMode(TabGridMode.TwoVertical);
                grid.RemoveTab(scripting);
                grid.InsertTab(scripting, 1, true);
                floating.Float(statistics);
                FloatingLayoutEntry saved = floating.GetLayout().Single(e => e.PageName == statistics.Name);
                string project = Path.Combine(_dir, "layout.cantrace");
                window.Form.SaveXmlFile(project);

                floating.DockAll();
                grid.SetMode(TabGridMode.Single);
                Assert.False(floating.IsFloating(statistics));

                window.Form.OpenXmlFile(project);
                Assert.Equal(TabGridMode.TwoVertical, grid.Mode);
                Assert.Equal(1, grid.SectionIndexOf(scripting));
                Assert.True(floating.IsFloating(statistics));
                Assert.Equal(saved.Bounds, floating.GetLayout().Single(e => e.PageName == statistics.Name).Bounds);
            }
        }
    }
}
