using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using CANLib;
using ConfXMLFileDef;
using KvaserCANLib;
using Microsoft.Win32;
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
                Assert.Contains("TEST-KEY-0001", CANLib.License.StoredKeys());
                Assert.Equal(CANLib.License.LicReturnCode.NoLicense, new CANLib.License().CheckLicense());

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
