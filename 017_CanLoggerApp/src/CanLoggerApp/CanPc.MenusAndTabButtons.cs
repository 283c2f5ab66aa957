/*
 * Handles the main form's menu, keyboard and toolbar events. View-menu items show or hide tab
 * pages in the tab grid. The License Manager and Report Bug items gather user, OS, version,
 * registry license and device details into one dialog. F1 opens an HTML help page for the current
 * tab. Toolbar clicks are passed to the trace, data, send, statistics and node-scanner controls,
 * which then set the buttons' Enabled and Checked states; events raised by those controls set the
 * same buttons from the other side, so a rule changed on one side usually belongs on the other
 * too. After settings load, SetLoadedControls copies the trace view's loaded state onto the
 * toolbar, and two paint handlers draw separator lines.
 */
using System;
using System.IO;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Reflection;
using System.Threading;
using Microsoft.Win32;

using log4net;
using ConfigurationXMLParser;

using GraphControl;
using GUILib;
using GUILib.NSTraceListView;
using GUILib.NSDataListView;

using CANLib;
using KvaserCANLib;
using SoftingCANLib;
using LogWrapper;
using CANopenLibrary;
using CanCommon;
using System.Security.Principal;

namespace CanLoggerApp
{
    public partial class CanPc : System.Windows.Forms.Form
    {
        /// <summary>
        /// Logger named after CanPc: in a static field initializer the current method is the type's
        /// static constructor, whose declaring type is this class.
        /// </summary>
        private static ILog log = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType);
        /// <summary>
        /// Static, so a single value is shared by every CanPc instance.
        /// </summary>
        static string _cmlProjectFileName = String.Empty;
        /// <summary>
        /// Created signaled, so the first WaitOne passes at once and the event then resets itself;
        /// each later Set lets exactly one waiter through.
        /// </summary>
        static AutoResetEvent _errorMessageWithInvokeMutex = new AutoResetEvent(true);

        /// <summary>
        /// Toggles a tab page in the docked tab grid. A checked menu item is taken to mean the tab
        /// is shown, so clicking it removes the tab and hides that view's own menu items. An
        /// unchecked item puts the tab back at position 0.
        /// </summary>
        private void ui_tabMenuItem_Click(object sender, EventArgs e)
        {
            // The page is released from the float manager before any grid change, whichever way
            // the toggle goes; the page comes from TabPageForViewMenuItem.
            _floatManager.Release(TabPageForViewMenuItem(sender));

            if (sender == ui_traceTabMenuItem)
            {
                if (ui_traceTabMenuItem.Checked)
                {
                    _tabGrid.RemoveTab(ui_tabTrace);
                    // Only the removal path touches the view's menu items; reinserting the tab
                    // does not call SetMenuItemVisible.
                    ui_TraceListView.SetMenuItemVisible(false);
                }
                else
                    _tabGrid.InsertTab(ui_tabTrace, 0, true);
            }
            else if (sender == ui_dataTabMenuItem)
            {
                if (ui_dataTabMenuItem.Checked)
                {
                    _tabGrid.RemoveTab(ui_tabData);
                    ui_dataListView.SetMenuItemVisible(false);
                }
                else
                    _tabGrid.InsertTab(ui_tabData, 0, true);
            }
            else if (sender == ui_sendTabMenuItem)
            {
                if (ui_sendTabMenuItem.Checked)
                {
                    _tabGrid.RemoveTab(ui_tabSend);
                    ui_sendGridView.SetMenuItemVisible(false);
                }
                else
                    _tabGrid.InsertTab(ui_tabSend, 0, true);
            }
            else if (sender == ui_graphTabMenuItem)
            {
                if (ui_graphTabMenuItem.Checked)
                {
                    _tabGrid.RemoveTab(ui_tabGraph);
                    ui_graphCtrl.SetMenuItemVisible(false);
                }
                else
                    _tabGrid.InsertTab(ui_tabGraph, 0, true);
            }
            else if (sender == ui_statisticsTabMenuItem)
            {
                if (ui_statisticsTabMenuItem.Checked)
                {
                    _tabGrid.RemoveTab(ui_tabStatistic);
                    ui_statisticView.SetMenuItemVisible(false);
                }
                else
                    _tabGrid.InsertTab(ui_tabStatistic, 0, true);
            }
            else if (sender == ui_canOpenNodeScannerTabMenuItem)
            {
                if (ui_canOpenNodeScannerTabMenuItem.Checked)
                {
                    _tabGrid.RemoveTab(ui_tabCANopenNodeScanner);
                    ui_canOpenNodeScanner.SetMenuItemVisible(false);
                }
                else
                    _tabGrid.InsertTab(ui_tabCANopenNodeScanner, 0, true);
            }
            else if (sender == ui_scriptingTabMenuItem)
            {
                if (ui_scriptingTabMenuItem.Checked)
                {
                    // Unlike the other tabs, no view menu items are hidden when the scripting tab
                    // is removed.
                    _tabGrid.RemoveTab(ui_tabScripting);
                }
                else
                    _tabGrid.InsertTab(ui_tabScripting, 0, true);
            }
            // Menu layout is suspended while SwitchTab runs, so any menu changes it makes are laid
            // out once at ResumeLayout instead of after each change.
            mainMenu1.SuspendLayout();
            SwitchTab();
            mainMenu1.ResumeLayout();
        }

        /// <summary>
        /// Maps each view menu item to its tab page, pairing them the same way as the branches in
        /// ui_tabMenuItem_Click; a new view needs an entry in both places.
        /// </summary>
        TabPage TabPageForViewMenuItem(object menuItem)
        {
            if (menuItem == ui_traceTabMenuItem)
                return ui_tabTrace;
            if (menuItem == ui_dataTabMenuItem)
                return ui_tabData;
            if (menuItem == ui_sendTabMenuItem)
                return ui_tabSend;
            if (menuItem == ui_graphTabMenuItem)
                return ui_tabGraph;
            if (menuItem == ui_statisticsTabMenuItem)
                return ui_tabStatistic;
            if (menuItem == ui_canOpenNodeScannerTabMenuItem)
                return ui_tabCANopenNodeScanner;
            if (menuItem == ui_scriptingTabMenuItem)
                return ui_tabScripting;

            // An unknown item fails the assertion only in debug builds; in release builds null is
            // returned, and ui_tabMenuItem_Click passes that null on to the float manager.
            Debug.Assert(false, "Unknown view menu item");
            return null;
        }
        /// <summary>
        /// Shared by the License Manager and Report Bug menu items, with the sender choosing the
        /// caption. Builds one text from user and OS details, the program version, the licenses
        /// stored in the registry and the license state of each non-virtual device. It shows that
        /// text and copies it to the clipboard when the user clicks OK.
        /// </summary>
        private void ui_LicenseManager_Click(object sender, EventArgs e)
        {
            // Report Bug gathers and shows the same information under its own caption.
            string caption = sender == ui_reportBugMenuItem ? "Report Bug" : "License Manager";
            // A disabled CAN settings item is read as being on the bus; the method then returns
            // before any registry read or device license check.
            if (ui_canSettingsMenuItem.Enabled == false)
            {
                ModernMessageBox.Show(this, "Please go off bus before opening " + caption, caption,
                        MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, default(MessageBoxOptions));
                return;
            }
            try
            {
                // Only the dialog text uses this separator; the clipboard copy joins the same
                // sections with plain newlines.
                const string separator = "----------\n";

                // OS information.
                string osInformation = GetOSInformation();

                // Program Version.
                Lormetro.Util.Version version = new Lormetro.Util.Version(Application.ProductVersion);
                // The formatted version is built from Application.ProductVersion, which comes from
                // the assembly's version attributes.
                string versionInfo = "CANtrace: " + version.getFormatted() + "\n";
                string gitBranch = "HEAD"; ;
                // Only debug builds report a branch line: with gitBranch starting as "HEAD" it
                // reads "Branch: HEAD". Release builds set it empty so nothing is added.
                if (version.IsDebug)
                {
                    gitBranch = "Branch: " + gitBranch + "\n";
                }
                else
                    gitBranch = "";

                string licensesInfo = "Licenses:\n";
                // CreateSubKey opens the key if it exists and creates it otherwise, so a missing
                // key normally comes back empty rather than null. If registry access is refused it
                // throws UnauthorizedAccessException, which the first catch handles.
                RegistryKey rk = Registry.CurrentUser.CreateSubKey(AddLicenseKey.LicensesRegistryKey, RegistryKeyPermissionCheck.ReadSubTree);
                if (rk == null)
                {
                    // CreateSubKey() returns null if SubKey can't be created.
                    licensesInfo += "Licenses folder in the Registry is missing\n";
                    // Names the vendor key that was searched, so the report shows where the
                    // licenses were expected.
                    RegistryKey searchFolder = Registry.CurrentUser.OpenSubKey(AddLicenseKey.VendorRegistryKey, RegistryKeyPermissionCheck.ReadSubTree);
                    licensesInfo += "Searched in: " + searchFolder.Name + "\n";
                }
                else
                {
                    // Restarts the header, with an extra blank line, before the values are listed.
                    licensesInfo = "Licenses:\n\n";
                    // Values are read by the names "1", "2", … up to the value count. For example,
                    // with three values the names 1, 2 and 3 are read. A name with no value adds
                    // only an empty line, because a null concatenates as an empty string.
                    for (int i = 1; i <= rk.ValueCount; i++)
                    {
                        licensesInfo += rk.GetValue(i.ToString()) + "\n";
                    }
                }

                // Plugged in hardware.
                String pluggedInHardware = "Plugged in hardwares:\n\n";
                // Virtual devices come back in this list too; the loop below filters them out.
                List<IDevice> pluggedInDevices = DeviceManager.Instance.ListAvailableDevices();
                Lormetro.Licensor.License licenseDataObj = new Lormetro.Licensor.License();
                licenseDataObj.Type = 1;
                String type = null;
                foreach (var configurationItem in pluggedInDevices)
                {
                    // The match is case-sensitive; devices whose name contains "Virtual" get no
                    // license check and no line in the report.
                    if (!configurationItem.Name.Contains("Virtual"))
                    {
                        // Each hardware device's license is looked up by its serial, and the type
                        // code picks the wording. For example, type 2 with 3 days and 5 hours left
                        // reads "demo license, expires in: 3 days 5 hours."
                        licenseDataObj = CANLib.License.CheckLicenseOnDeviceSerial(configurationItem);
                        switch (licenseDataObj.Type)
                        {
                            case 1: type = "no license."; break;
                            case 2: type = "demo license, expires in: " + licenseDataObj.timeLeft().Days + " days " + licenseDataObj.timeLeft().Hours + " hours."; break;
                            case 0: type = "full license."; break;
                            default: type = "unknown license type."; break;
                        }

                        // One line per device, e.g. "<name>, serial No. <serial>, full license."
                        pluggedInHardware += configurationItem.Name + ", serial No. " + configurationItem.SerialNumber + ", " + type + "\n";
                    }
                }

                // show details
                if (ModernMessageBox.Show(
                        this, 
                        osInformation + versionInfo + gitBranch + separator + licensesInfo +  separator + pluggedInHardware + separator + "Click OK to copy information to clipboard. " +
                        "If you have problems, send this to support@canvendor.example for support. Thank you.",
                        caption,
                        MessageBoxButtons.OKCancel,
                        MessageBoxIcon.Question) == DialogResult.OK)
                {
                    // The copied text starts with the caption and " Info:", then the same sections
                    // without the dashed separators or the closing instructions.
                    Clipboard.SetText(caption + " Info:\n" + osInformation + versionInfo + gitBranch + "\n" + licensesInfo + "\n" + pluggedInHardware);
                }
            }
            catch (UnauthorizedAccessException)
            {
                // Reached when the registry refuses access; no report is shown in that case, only
                // this notice.
                ModernMessageBox.Show(this, 
                    "You must have Administrator rights to read the registry. Please log in as administrator.",
                    caption,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Information,
                    MessageBoxDefaultButton.Button1,
                    default(MessageBoxOptions));
            }
            catch
            (Exception ex)
            {
                // Any other failure shows the exception text and copies it to the clipboard on
                // Yes; the OS and license details collected so far are not included.
                if (ModernMessageBox.Show(
                        "Failed to read license status." +
                        "\nPlease send below log and your operating system information to support@canvendor.example" +
                        "\nClick Yes button to copy log to clipboard.\nThank you.\n--- log ---\n" +
                        ex.ToString(), caption, MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                    == DialogResult.Yes)
                {
                    Clipboard.SetText(ex.ToString());
                }
            }
        }
        /// <summary>
        /// Helper method to find out Windows OS version and
        /// whether user is Admin or standard user.
        /// </summary>
        /// <returns> String containing all needed information</returns>
        private string GetOSInformation()
        {
            // Admin status is membership in the built-in Administrators role for the current
            // Windows identity. With UAC, an administrator account that is not elevated is
            // reported as not in the role.
            WindowsIdentity currentUser = WindowsIdentity.GetCurrent();
            WindowsPrincipal principal = new WindowsPrincipal(currentUser);
            bool isAdmin = principal.IsInRole(WindowsBuiltInRole.Administrator);
            String userInfo = "User: " + currentUser.Name.ToString() + ", ";
            if (isAdmin)
            {
                userInfo += "running CANtrace as Administrator\n";
            }
            else
            {
                userInfo += "running CANtrace as Non-Admin\n";
            }
            // Returns two lines: "OS: " plus the version text, then the user line built above.
            return "OS: " + Lormetro.Util.SysInfo.WindowsVersion() + "\n" + userInfo;
        }

        /// <summary>
        /// Each edit-menu command here acts on the script text box, whichever tab has focus.
        /// </summary>
        private void copyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ScriptTextBox.Copy();
        }

        private void pasteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ScriptTextBox.Paste();
        }

        private void cutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ScriptTextBox.Cut();
        }

        private void selectAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ScriptTextBox.SelectAll();
        }

        private void undoToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ScriptTextBox.Undo();
        }

        private void ui_dataViewSettingsButton_Click(object sender, EventArgs e)
        {
            // Opens the data view's signal configuration; the toolbar state is not touched.
            ui_dataListView.OpenSignalConfigurationView();
        }

        /// <summary>
        /// When the sender is a floating tab window, its page is the current tab; any other sender
        /// uses the selected docked tab. F1 and Ctrl+Backspace are judged against that tab.
        /// </summary>
        private void CanPc_KeyDown(object sender, KeyEventArgs e)
        {
            FloatingTabForm floater = sender as FloatingTabForm;
            TabPage currentTab = floater != null ? floater.Page : SelectedDockedTab();
            if (e.KeyCode == Keys.F1)
            {
                showHelpForTab(currentTab);
            }

            // Word deletion applies only while the scripting tab is current, and it edits the
            // script text box directly.
            if ((e.Control) && (e.KeyCode == Keys.Back) && (currentTab == ui_tabScripting))
            {
                // Make it to remove a word and not a line.
                e.SuppressKeyPress = true;
                // The key press is already suppressed, so when nothing is deleted (no box, or
                // caret at 0) the box does not act on Ctrl+Backspace either.
                TextBox t = ScriptTextBox;
                if (t == null || t.SelectionStart == 0)
                {
                    return;
                }
                // Works back from the caret, ignoring any selection length: first over spaces,
                // then over the word before them. Example: "abc def  " with the caret at 9 skips
                // the two spaces to index 6, then "def" to the space at 3, so pos is 4 and 5
                // characters are removed, leaving "abc " with the caret at 4.
                int start = t.SelectionStart;
                string text = t.Text;
                int position = start - 1;
                // Only the space character separates words here; tabs and line breaks count as
                // part of a word.
                while (position >= 0 && text[position] == ' ')
                    position--;
                while (position >= 0 && text[position] != ' ')
                    position--;
                int pos = position + 1;
                // Assigning Text moves the caret, so SelectionStart is set again afterwards to
                // leave it where the deleted word began.
                t.Text = text.Remove(pos, start - pos);
                t.SelectionStart = pos;
            }
        }

        /// <summary>
        /// Maps each tab to a page under "Tab Views" in helpBaseDir and falls back to index.html
        /// when that page is missing. For an unknown tab relativePath stays empty, Combine returns
        /// helpBaseDir itself, File.Exists is false for a directory, and the index page is tried.
        /// </summary>
        private void showHelpForTab(TabPage tab)
        {
            string relativePath = "";
            if (tab == ui_tabTrace)
            {
                relativePath = System.IO.Path.Combine("Tab Views", "trace.html");
            }
            else if (tab == ui_tabSend)
            {
                relativePath = System.IO.Path.Combine("Tab Views", "send.html");
            }
            else if (tab == ui_tabData)
            {
                relativePath = System.IO.Path.Combine("Tab Views", "data.html");
            }
            else if (tab == ui_tabGraph)
            {
                relativePath = System.IO.Path.Combine("Tab Views", "graph.html");
            }
            else if (tab == ui_tabStatistic)
            {
                relativePath = System.IO.Path.Combine("Tab Views", "statistics.html");
            }
            else if (tab == ui_tabCANopenNodeScanner)
            {
                relativePath = System.IO.Path.Combine("Tab Views", "nodescanner.html");
            }
            else if (tab == ui_tabScripting)
            {
                relativePath = System.IO.Path.Combine("Tab Views", "scripting.html");
            }

            string fullPath = System.IO.Path.Combine(helpBaseDir, relativePath);
            if (!System.IO.File.Exists(fullPath))
            {
                fullPath = System.IO.Path.Combine(helpBaseDir, "index.html");
            }

            if (System.IO.File.Exists(fullPath))
            {
                try
                {
                    // With shell execution the HTML file is opened by the system's default handler
                    // for that file type.
                    var psi = new System.Diagnostics.ProcessStartInfo()
                    {
                        FileName = fullPath,
                        UseShellExecute = true
                    };
                    // Mono's shell execution opens no document, so off Windows the desktop's
                    // opener (xdg-open) is given the page.
                    if (Environment.OSVersion.Platform == PlatformID.Unix)
                    {
                        // The path is quoted so that spaces survive argument splitting; with
                        // UseShellExecute off, xdg-open is started as a program.
                        psi = new System.Diagnostics.ProcessStartInfo("xdg-open", "\"" + fullPath + "\"") { UseShellExecute = false };
                    }
                    System.Diagnostics.Process.Start(psi);
                }
                catch (Exception ex)
                {
                    // A start failure is shown in a message box instead of escaping the key
                    // handler.
                    ModernMessageBox.Show("Unable to open help file: " + ex.Message, "Help Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                // Reached only when the index page is missing as well.
                ModernMessageBox.Show("Documentation files could not be located.", "Help Missing", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }


        //------------------------------------------------------------------------------

        // Events comming from the toolstrip menu

        //------------------------------------------------------------------------------

        #region Trace Tab -----------------------------------------------------------

        private void ui_TraceViewShowGridsButton_Click(object sender, EventArgs e)
        {
            // The check mark is flipped, not read from the view, so it stays in step only while
            // the button and the view start in step.
            ui_TraceListView.ChangeShowGrids();
            ui_TraceViewShowGridsButton.Checked = !ui_TraceViewShowGridsButton.Checked;
        }

        private void ui_TraceViewFixedViewButton_Click(object sender, EventArgs e)
        {
            // In fixed view the Fixed button is disabled because it is already active, Scroll is
            // enabled, and delta time becomes available; it is available only in fixed view.
            ui_TraceListView.ChangeFixedView();
            ui_TraceViewFixedViewButton.Enabled = false;
            ui_TraceViewScrollViewButton.Enabled = true;
            ui_TraceViewDeltaTimeButton.Enabled = true;
        }

        private void ui_TraceViewDeltaTimeButton_Click(object sender, EventArgs e)
        {
            // Same toggling rule as the grid button: the check mark follows by flipping.
            ui_TraceListView.ChangeDeltaTime();
            ui_TraceViewDeltaTimeButton.Checked = !ui_TraceViewDeltaTimeButton.Checked;
        }

        private void ui_TraceViewClearDataButton_Click(object sender, EventArgs e)
        {
            // Clears the trace rows; the toolbar buttons keep their states.
            ui_TraceListView.DoClearData();
        }

        private void ui_TraceViewCopyToClipboardButton_Click(object sender, EventArgs e)
        {
            ui_TraceListView.DoCopyToClipboard();
        }

        private void ui_TraceViewShowColorsButton_Click(object sender, EventArgs e)
        {
            // Same toggling rule as the grid and delta-time buttons.
            ui_TraceListView.ChangeShowColors();
            ui_TraceViewShowColorsButton.Checked = !ui_TraceViewShowColorsButton.Checked;
        }

        #endregion Trace Tab -----------------------------------------------------------

        #region Send Tab -----------------------------------------------------------

        private void ui_SendViewAddMessageButton_Click(object sender, EventArgs e)
        {
            // Each send-grid button forwards to the grid's toolbar method of the same purpose.
            ui_sendGridView.ToolBarAddMessage();
        }

        private void ui_SendViewRemoveButton_Click(object sender, EventArgs e)
        {
            ui_sendGridView.ToolBarRemoveMessage();
        }

        private void ui_SendViewRemoveAllButton_Click(object sender, EventArgs e)
        {
            ui_sendGridView.ToolBarRemoveAll();
        }

        /// <summary>
        /// The clear and reset buttons of the data view, the statistics view and the node scanner
        /// are handled in this region as well.
        /// </summary>
        private void ui_dataViewClearValuesButton_Click(object sender, EventArgs e)
        {
            ui_dataListView.ToolbarClearValues();
        }

        private void ui_StatisticViewClearValuesButton_Click(object sender, EventArgs e)
        {
            ui_statisticView.ToolbarClearValues();
        }

        private void ui_CANopenNodeScannerResetButton_Click(object sender, EventArgs e)
        {
            ui_canOpenNodeScanner.ToolbarReset();
        }

        #endregion Send Tab -----------------------------------------------------------

        //------------------------------------------------------------------------------
        #region Events from the trace view

        private void CTraceListView_ViewModeChangedToFixed(object sender, EventArgs e)
        {
            // The mode has been changed to fixed, move the radiobutton to point to Fixed view
            ui_TraceViewFixedViewButton.Checked = true;
            // Same button state as the Fixed button click and as SetLoadedControls for a loaded
            // fixed view.
            ui_TraceViewScrollViewButton.Checked = false;
            ui_TraceViewScrollViewButton.Enabled = true;
            ui_TraceViewFixedViewButton.Enabled = false;
            ui_TraceViewDeltaTimeButton.Enabled = true;
        }

        /// <summary>
        /// Scroll mode disables delta time and also clears its check mark, so no delta-time state
        /// is shown while scrolling.
        /// </summary>
        private void CTraceListView_ViewModeChangedToScroll(object sender, EventArgs e)
        {
            // The mode has been changed to scrollable, move the radiobutton to point to scroll view
            ui_TraceViewFixedViewButton.Checked = false;
            ui_TraceViewScrollViewButton.Checked = true;
            ui_TraceViewScrollViewButton.Enabled = false;
            ui_TraceViewFixedViewButton.Enabled = true;
            ui_TraceViewDeltaTimeButton.Enabled = false;
            ui_TraceViewDeltaTimeButton.Checked = false;
        }

        /// <summary>
        /// Leaves the buttons in the scroll state: Scroll disabled, Fixed enabled, and delta time
        /// disabled and unchecked.
        /// </summary>
        private void ui_TraceViewScrollViewButton_Click(object sender, EventArgs e)
        {
            ui_TraceListView.ChangeFixedView();
            ui_TraceViewScrollViewButton.Enabled = false;
            ui_TraceViewFixedViewButton.Enabled = true;
            ui_TraceViewDeltaTimeButton.Enabled = false;
            ui_TraceViewDeltaTimeButton.Checked = false;
        }

        private void CTraceListView_ShowGridsChanged(object sender, EventArgs e)
        {
            // The mode for grids has been changed, update the radiobutton
            ui_TraceViewShowGridsButton.Checked = !ui_TraceViewShowGridsButton.Checked;
        }

        /// <summary>
        /// Flips instead of setting, so each event has to match exactly one change in the view.
        /// </summary>
        private void CTraceListView_ShowColorsChanged(object sender, EventArgs e)
        {
            ui_TraceViewShowColorsButton.Checked = !ui_TraceViewShowColorsButton.Checked;
        }

        private void CTraceListView_TimeModeChanged(object sender, EventArgs e)
        {
            // The mode for time has been changed, update the radiobutton
            ui_TraceViewDeltaTimeButton.Checked = !ui_TraceViewDeltaTimeButton.Checked;
        }

        /// <summary>
        /// The three interpretation buttons act as a radio group: the active one is checked and
        /// disabled, and the other two are unchecked and enabled.
        /// </summary>
        private void CTraceListView_InterpretationChangedToCANopen(object sender, EventArgs e)
        {
            ui_TraceViewInterpretationNone.Enabled = true;
            ui_TraceViewInterpretationJ1939.Enabled = true;
            ui_TraceViewInterpretationCANopen.Enabled = false;

            ui_TraceViewInterpretationNone.Checked = false;
            ui_TraceViewInterpretationJ1939.Checked = false;
            ui_TraceViewInterpretationCANopen.Checked = true;
        }

        private void CTraceListView_InterpretationChangedToJ1939(object sender, EventArgs e)
        {
            ui_TraceViewInterpretationNone.Enabled = true;
            ui_TraceViewInterpretationJ1939.Enabled = false;
            ui_TraceViewInterpretationCANopen.Enabled = true;

            ui_TraceViewInterpretationNone.Checked = false;
            ui_TraceViewInterpretationCANopen.Checked = false;
            ui_TraceViewInterpretationJ1939.Checked = true;
        }

        private void CTraceListView_InterpretationChangedToNone(object sender, EventArgs e)
        {
            ui_TraceViewInterpretationNone.Enabled = false;
            ui_TraceViewInterpretationJ1939.Enabled = true;
            ui_TraceViewInterpretationCANopen.Enabled = true;

            ui_TraceViewInterpretationJ1939.Checked = false;
            ui_TraceViewInterpretationCANopen.Checked = false;
            ui_TraceViewInterpretationNone.Checked = true;
        }

        /// <summary>
        /// Only the other two buttons are unchecked here; this button's check mark is set by
        /// CTraceListView_InterpretationChangedToNone.
        /// </summary>
        private void ui_TraceViewInterpretationNone_Click(object sender, EventArgs e)
        {
            ui_TraceListView.ChangeToNone();
            ui_TraceViewInterpretationNone.Enabled = false;
            ui_TraceViewInterpretationJ1939.Enabled = true;
            ui_TraceViewInterpretationCANopen.Enabled = true;

            ui_TraceViewInterpretationJ1939.Checked = false;
            ui_TraceViewInterpretationCANopen.Checked = false;
        }

        private void ui_TraceViewInterpretationJ1939_Click(object sender, EventArgs e)
        {
            // As with None, this button's own check mark is set by the view's J1939 event handler,
            // not here.
            ui_TraceListView.ChangeToJ1939();
            ui_TraceViewInterpretationNone.Enabled = true;
            ui_TraceViewInterpretationJ1939.Enabled = false;
            ui_TraceViewInterpretationCANopen.Enabled = true;

            ui_TraceViewInterpretationNone.Checked = false;
            ui_TraceViewInterpretationCANopen.Checked = false;
            
        }

        private void ui_TraceViewInterpretationCANopen_Click(object sender, EventArgs e)
        {
            // This button's own check mark is set by
            // CTraceListView_InterpretationChangedToCANopen.
            ui_TraceListView.ChangeToCANopen();
            ui_TraceViewInterpretationNone.Enabled = true;
            ui_TraceViewInterpretationJ1939.Enabled = true;
            ui_TraceViewInterpretationCANopen.Enabled = false;

            ui_TraceViewInterpretationNone.Checked = false;
            ui_TraceViewInterpretationJ1939.Checked = false;
        }

        //based on loaded settings, set CANtrace controls to same settings. 
        private void SetLoadedControls()
        {
            // The interpretation is applied through PerformClick, which runs the click handler and
            // so also calls the view's ChangeTo method. A string other than these three exact,
            // case-sensitive values leaves the buttons unchanged.
            String interpretation = ui_TraceListView.GetProtocolInterpretation();
            if (interpretation == "None")
            {
                ui_TraceViewInterpretationNone.PerformClick();
            }
            else if (interpretation == "J1939")
            {
                ui_TraceViewInterpretationJ1939.PerformClick();
            }
            else if (interpretation == "CANopen")
            {
                ui_TraceViewInterpretationCANopen.PerformClick();
            }

            //get loaded control values: fixed view/scrollable, show grids, deltatime, show colors
            bool[] tempArr = ui_TraceListView.GetTraceViewControls();
            //if fixedview
            if (tempArr[0])
            {
                // The mode has been changed to fixed, move the radiobutton to point to Fixed view
                ui_TraceViewFixedViewButton.Checked = true;
                // Same button state as CTraceListView_ViewModeChangedToFixed sets.
                ui_TraceViewScrollViewButton.Checked = false;
                ui_TraceViewScrollViewButton.Enabled = true;
                ui_TraceViewFixedViewButton.Enabled = false;
                ui_TraceViewDeltaTimeButton.Enabled = true;
            }
            else
            {
                // The mode has been changed to scrollable, move the radiobutton to point to scroll view
                ui_TraceViewFixedViewButton.Checked = false;
                ui_TraceViewScrollViewButton.Checked = true;
                // Same button state as CTraceListView_ViewModeChangedToScroll sets.
                ui_TraceViewScrollViewButton.Enabled = false;
                ui_TraceViewFixedViewButton.Enabled = true;
                // Entries 1 to 3 are applied after this block, so their values replace the Checked
                // states set above.
                ui_TraceViewDeltaTimeButton.Enabled = false;
                ui_TraceViewDeltaTimeButton.Checked = false;
            }

            //show grids
            ui_TraceViewShowGridsButton.Checked = tempArr[1];

            //deltatime
            ui_TraceViewDeltaTimeButton.Checked = tempArr[2];

            // The mode for colors has been changed, update the checkbox
            ui_TraceViewShowColorsButton.Checked = tempArr[3];
        }

        //a xml file has been loaded, setting controls based on file values.
        private void CTraceListView_LoadedNewControls(object sender, EventArgs e)
        {
            // Runs after a settings file is loaded, and rebuilds all trace toolbar state from the
            // view.
            SetLoadedControls();
        }
        #endregion Events from the trace view

        //------------------------------------------------------------------------------
        #region Events from the Data view

        private void ui_DataViewLargeFont_Click(object sender, EventArgs e)
        {
            // The font buttons form a two-way radio pair: the active one is disabled, and the
            // other is enabled and unchecked.
            ui_dataListView.ChangeToLargeFont();
            ui_DataViewNormalFont.Enabled = true;
            ui_DataViewLargeFont.Enabled = false;
            ui_DataViewNormalFont.Checked = false;
        }

        private void ui_DataViewNormalFont_Click(object sender, EventArgs e)
        {
            ui_dataListView.ChangeToNormalFont();
            ui_DataViewNormalFont.Enabled = false;
            ui_DataViewLargeFont.Enabled = true;
            ui_DataViewLargeFont.Checked = false;
        }

        /// <summary>
        /// Raised by the data view; sets both buttons fully, including their check marks, unlike
        /// the click handlers.
        /// </summary>
        private void DataListView_FontChangedToLarge(object sender, EventArgs e)
        {
            ui_DataViewNormalFont.Enabled = true;
            ui_DataViewLargeFont.Enabled = false;

            ui_DataViewNormalFont.Checked = false;
            ui_DataViewLargeFont.Checked = true;
        }

        private void DataListView_FontChangedToNormal(object sender, EventArgs e)
        {
            ui_DataViewNormalFont.Enabled = false;
            ui_DataViewLargeFont.Enabled = true;

            ui_DataViewLargeFont.Checked = false;
            ui_DataViewNormalFont.Checked = true;
        }

        /// <summary>
        /// Only sizes 10 (normal) and 12 (large) are recognised; any other size leaves both buttons
        /// unchanged.
        /// </summary>
        private void SetFontSizeWhenOpeningCANtrace()
        {
            //Set radiobuttons correctly, when opening CANtrace
            int size = ui_dataListView.GetFontSize();

            if (size == 10)
            {
                ui_DataViewNormalFont.Enabled = false;
                ui_DataViewLargeFont.Enabled = true;

                ui_DataViewLargeFont.Checked = false;
                ui_DataViewNormalFont.Checked = true;
            }
            else if (size == 12)
            {
                ui_DataViewNormalFont.Enabled = true;
                ui_DataViewLargeFont.Enabled = false;

                ui_DataViewNormalFont.Checked = false;
                ui_DataViewLargeFont.Checked = true;
            }
            
        }

        #endregion Events from the Data view


        #region Skinning --------------------------------------------------------
        /// <summary>
        /// Static, so shared by every instance; each of the three starts as an empty string.
        /// </summary>
        private static string cmdlineTabs = "";
        private static string cmdlineDeftab = "";
        private static string cmdlineOnbus = "";

        /// <summary>
        /// Paint a line to the bottom of the main toolbar.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolStripMainForm_Paint(object sender, PaintEventArgs e)
        {
            // Returns without drawing when the sender is not a ToolStrip.
            ToolStrip ts = sender as ToolStrip;
            if (ts == null) return;
            // The using block disposes the pen after each paint.
            using (Pen p = new Pen(SystemColors.ControlDark, 2))
            {
                // Example: a strip 800 wide and 30 high gets a 2-pixel line from (6,28) to
                // (794,28), inset 6 pixels at each end.
                int y = ts.Height - 2;
                e.Graphics.DrawLine(p, 6, y, ts.Width - 6, y);
            }
        }

        private void statusStrip1_Paint(object sender, PaintEventArgs e)
        {
            StatusStrip ss = sender as StatusStrip;
            if (ss == null) return;
            using (Pen p = new Pen(SystemColors.ControlDark, 1))
            {
                // Draws a 1-pixel line across the full width at y = 1, near the top edge of the
                // status strip.
                e.Graphics.DrawLine(p, 0, 1, ss.Width, 1);
            }
        }
        #endregion
    }
}
