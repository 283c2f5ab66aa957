using System;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Scripting;
using Microsoft.Scripting.Hosting;
using Microsoft.Win32;
using IronPython.Hosting;

using CANLib;
using GUILib;
using Lormetro.Util;

namespace CanLoggerApp
{
    /// <summary>
    /// The licence menu and its expiry, About, the database editor, the database logging settings
    /// and the scripting tab's engine.
    /// </summary>
    public partial class CanPc : Form
    {
        /// <summary>
        /// The function of the script that is called with each frame received, when the script
        /// has one.
        /// </summary>
        private const string ScriptReceiveFunction = "receive";

        /// <summary>
        /// Put in front of the script; importCount counts its lines, so that error line numbers
        /// are those of the script tab.
        /// </summary>
        private const string ScriptImports = "from CanLoggerApp import CanMsg\n";

        private ScriptEngine _scriptEngine;
        private object _scriptReceive;
        private readonly object _scriptLock = new object();

        #region Licence

        private void ImportLicense(object sender, EventArgs e)
        {
            using (AddLicenseKey licenseKeyForm = new AddLicenseKey())
            {
                if (licenseKeyForm.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
            }
            RefreshLicenseStatus();
            if (!CheckLicenseStatus())
            {
                ModernMessageBox.Show(this, "The license key was stored, but it gives no valid license: logging to file stays off.",
                    "Import License", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Called by the licence check when a demo licence runs out: logging stops, and the user
        /// may import a key.
        /// </summary>
        private void LicenseExpired()
        {
            if (InvokeRequired)
            {
                BeginInvoke(new MethodInvoker(LicenseExpired));
                return;
            }
            if (_isOnBus && LoggingToFile)
            {
                UnActivateLogging();
            }
            RefreshLicenseStatus();
            string hardware = "Your current used hardware is: " + string.Join(", ",
                _CANDevicesList.Where(d => d.isActive && !(d is UnAssignedDevice)).Select(d => d.Name + " " + d.SerialNumber));
            using (LicenseExpiredForm form = new LicenseExpiredForm("Your evaluation period has ended.\r\nTo keep logging to file please buy a full license from our website:", hardware))
            {
                if (form.ShowDialog(this) == DialogResult.OK)
                {
                    RefreshLicenseStatus();
                    if (!CheckLicenseStatus())
                    {
                        ModernMessageBox.Show(this, "The license key was stored, but it gives no valid license: logging to file stays off.",
                            "Import License", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
            }
        }

        private void ui_miReportBug_Click(object sender, EventArgs e)
        {
            ui_LicenseManager_Click(sender, e);
        }

        private void AboutMenu_Click(object sender, EventArgs e)
        {
            string title = GetAssemblyTitle();
            ModernMessageBox.Show(this, title + "\n\nVersion " + CANtraceInfo.GetVersion() + "\nBuild " + GitInfo.ShortSha
                + " (" + GitInfo.BranchName + ", " + GitInfo.Year + ")\nProduct version " + Application.ProductVersion,
                "About " + title, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        #endregion

        #region Databases

        /// <summary>
        /// Starts the external database editor from the folder its installer registered.
        /// </summary>
        private void DatabaseEditor_Click(object sender, EventArgs e)
        {
            try
            {
                string path = "";
                RegistryKey key = Registry.LocalMachine.OpenSubKey(@"Software\KVASER AB\DbEdit3", false);
                if (key != null)
                {
                    // The first value holds the editor's folder.
                    foreach (string name in key.GetValueNames())
                    {
                        path = key.GetValue(name).ToString();
                        break;
                    }
                    key.Close();
                }
                if (path.Length == 0)
                {
                    ModernMessageBox.Show(this, "The database editor is not installed.", "Not installed",
                        MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                Process.Start(new ProcessStartInfo(path + "\\dbedit.exe") { UseShellExecute = false });
            }
            catch (Exception ex)
            {
                ModernMessageBox.Show(this, ex.ToString(), "Database Editor Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        private void ui_miDbcLogSettings_Click(object sender, EventArgs e)
        {
            using (DbcLogSettingsForm form = new DbcLogSettingsForm(_dbcMessageLogger))
            {
                form.ShowDialog(this);
            }
        }

        #endregion

        #region Scripting

        private void InitializeScripting()
        {
            defaultScript = string.Join(Environment.NewLine, new[]
            {
                "# Runs when going on bus. CANtraceAPI.Send(channel, msg) sends a CanMsg on a software channel;",
                "# a function receive(msg) is called with each frame received.",
                "#",
                "# def receive(msg):",
                "#     if msg.Id == 0x100:",
                "#         answer = CanMsg()",
                "#         answer.Id = 0x101",
                "#         answer.Dlc = 1",
                "#         answer.Data[0] = msg.Data[0]",
                "#         CANtraceAPI.Send(msg.Channel, answer)",
                ""
            });
            ScriptTextBox.Text = defaultScript;
            // Mono gives a text box its own context menu, which would hide the script's menu.
            ScriptTextBox.ContextMenu = null;
            SetScriptingState("Stopped", ModernColors.SoftBlack);
        }

        /// <summary>
        /// Runs the script tab's script when going on bus, with CANtraceAPI (sending on the
        /// channels) and CanMsg in its scope, and takes note of its receive function.
        /// </summary>
        private void StartScript()
        {
            lock (_scriptLock)
            {
                pythonOnBus = false;
                funcError = false;
                _scriptReceive = null;
                string script = ScriptTextBox.Text.Replace("\r\n", "\n");
                try
                {
                    if (_scriptEngine == null)
                    {
                        _scriptEngine = Python.CreateEngine();
                        _scriptEngine.Runtime.LoadAssembly(typeof(CanMsg).Assembly);
                    }
                    _scriptScope = _scriptEngine.CreateScope();
                    _scriptScope.SetVariable("CANtraceAPI", new CANtraceAPI(_CANDevicesList));
                    importCount = ScriptImports.Count(c => c == '\n');
                    _scriptEngine.Execute(ScriptImports + script, _scriptScope);

                    object receive;
                    pythonRecvFuncExists = _scriptScope.TryGetVariable(ScriptReceiveFunction, out receive)
                        && _scriptEngine.Operations.IsCallable(receive);
                    _scriptReceive = pythonRecvFuncExists ? receive : null;
                    pythonOnBus = true;
                }
                catch (Exception ex)
                {
                    log.Error("Script", ex);
                    SetScriptingState("Error: " + ScriptErrorText(ex), ModernColors.Red);
                    return;
                }
            }
            SetScriptingState(pythonRecvFuncExists ? "Running, receive(msg) called for each frame" : "Ran", ModernColors.Green);
        }

        private void StopScript()
        {
            lock (_scriptLock)
            {
                bool wasRunning = pythonOnBus;
                pythonOnBus = false;
                _scriptReceive = null;
                if (wasRunning && !funcError)
                {
                    SetScriptingState("Stopped", ModernColors.SoftBlack);
                }
            }
        }

        /// <summary>
        /// Hands a received frame, as a copy, to the script's receive function. The first error
        /// it raises is shown and ends the calls until the next start. A frame that comes in
        /// while the script starts waits for it. Runs on the device's thread.
        /// </summary>
        private void ScriptReceive(CanMessageData canMessage)
        {
            if (canMessage.IsInternal)
            {
                return;
            }
            lock (_scriptLock)
            {
                if (_scriptReceive == null || funcError)
                {
                    return;
                }
                try
                {
                    _scriptEngine.Operations.Invoke(_scriptReceive, new CanMsg(new CanMessageData(canMessage)));
                }
                catch (Exception ex)
                {
                    funcError = true;
                    log.Error("Script receive", ex);
                    SetScriptingState("Error in receive: " + ScriptErrorText(ex), ModernColors.Red);
                }
            }
        }

        /// <summary>
        /// The error's message with its line in the script tab, e.g. "line 3: name 'x' is not
        /// defined".
        /// </summary>
        private string ScriptErrorText(Exception ex)
        {
            int line = -1;
            if (ex is SyntaxErrorException)
            {
                line = ((SyntaxErrorException)ex).Line;
            }
            else if (_scriptEngine != null)
            {
                var frames = _scriptEngine.GetService<ExceptionOperations>().GetStackFrames(ex);
                if (frames.Count > 0)
                {
                    line = frames[frames.Count - 1].GetFileLineNumber();
                }
            }
            line -= importCount;
            return (line > 0 ? "line " + line + ": " : "") + ex.Message;
        }

        private void SetScriptingState(string text, Color color)
        {
            if (InvokeRequired)
            {
                BeginInvoke(new MethodInvoker(delegate { SetScriptingState(text, color); }));
                return;
            }
            toolStripStatusLabelScriptingState.Text = text;
            toolStripStatusLabelScriptingState.ForeColor = color;
        }

        #endregion
    }
}
