/*
 * Dialog for choosing an export format and a time span, in seconds, of graph data. Two trackbars
 * hold the lower and higher bounds. Their ValueChanged handlers keep the bounds at least one
 * apart, mirror them into the span bar and the dd:hh:mm:ss text boxes, and report them through
 * UpdateXaxis. Each text box is parsed when it validates and pushed back into its paired trackbar,
 * so the trackbar handlers run again. The format checkboxes act as a radio group that sets
 * ExportMode, the logging checkboxes fill the rest of LogSettings, and the caller reads
 * LogSettings after the dialog closes.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace GraphControl
{
    public partial class ExportGraphDataForm : Form
    {
        /// <summary>
        /// Receives the current lower and higher trackbar values in seconds.
        /// </summary>
        public delegate void UpdateXaxisDelegate(int lowerValue, int higherValue);
        /// <summary>
        /// Must be assigned before any trackbar value changes, including through
        /// SetValuesFromGraph, because both trackbar handlers invoke it without a null check.
        /// </summary>
        public UpdateXaxisDelegate UpdateXaxis;

        public struct LogSettingsInstance
        {
            /// <summary>
            /// Set by ui_exportGraphDataCheckBox_CheckedChanged: 1 for ASC, 2 for signal CSV, 3 for
            /// BLF.
            /// </summary>
            public int ExportMode;
            public bool SignalsInClearText;
            public bool MessageNamesInClearText;
            public bool CompressLogDataBLF;
        }
        private LogSettingsInstance _logSettings;
        public LogSettingsInstance LogSettings
        {
            // The struct is returned by value, so changing the result does not change the form's
            // settings.
            get { return _logSettings; }
        }

        private ErrorProvider _errorProvider = new ErrorProvider();
        private string _helpFilePath = "Graph.htm#exportgraphdata";

        // CONSTRUCTORS/FORM **********************************************************************************************
        public ExportGraphDataForm()
        {
            InitializeComponent();
            // ExportMode 1 matches the ASC checkbox that the designer checks, and
            // CompressLogDataBLF keeps its default of false.
            _logSettings = new LogSettingsInstance
            {
                ExportMode = 1,
                SignalsInClearText = false,
                MessageNamesInClearText = false
            };

            // These handlers are attached after InitializeComponent, so the designer's initial
            // Value assignments do not raise them.
            ui_exportGraphDataLowerSpanTrackbar.ValueChanged += Ui_exportGraphDataLowerSpanTrackbar_ValueChanged;
            ui_exportGraphDataHigherSpanTrackBar.ValueChanged += Ui_exportGraphDataHigherSpanTrackBar_ValueChanged;
            // Each lambda passes its paired trackbar, so one validating handler serves both text
            // boxes.
            ui_exportGraphDataLowerSpanTextBox.Validating += (sender, e) => { Ui_exportGraphDataSpanTextBox_Validating(sender, e, ui_exportGraphDataLowerSpanTrackbar); };
            ui_exportGraphDataHigherSpanTextBox.Validating += (sender, e) => { Ui_exportGraphDataSpanTextBox_Validating(sender, e, ui_exportGraphDataHigherSpanTrackBar); };

            ui_exportGraphDataSpanBar.Maximum = ui_exportGraphDataLowerSpanTrackbar.Maximum;
        }

        /// <summary>
        /// Lower and higher are clamped into [minimum, maximum] first, so the later Value
        /// assignments stay in range.
        /// </summary>
        public void SetValuesFromGraph(int lowerValue, int higherValue, int minimum, int maximum)
        {
            if (lowerValue <= minimum)
                lowerValue = minimum;
            if (higherValue >= maximum)
                higherValue = maximum;

            // Aims for about 20 ticks; for example, a range of 0..600 gives a tick every 30
            // seconds, and a range under 20 gives 0.
            ui_exportGraphDataLowerSpanTrackbar.TickFrequency = (maximum - minimum) / 20;
            ui_exportGraphDataHigherSpanTrackBar.TickFrequency = (maximum - minimum) / 20;

            ui_exportGraphDataLowerSpanTrackbar.Maximum = maximum;
            ui_exportGraphDataLowerSpanTrackbar.Minimum = minimum;
            ui_exportGraphDataHigherSpanTrackBar.Maximum = maximum;
            ui_exportGraphDataHigherSpanTrackBar.Minimum = minimum;

            ui_exportGraphDataSpanBar.Maximum = maximum;
            ui_exportGraphDataSpanBar.Minimum = minimum;
            ui_exportGraphDataSpanBar.StartPoint = lowerValue;
            ui_exportGraphDataSpanBar.StopPoint = higherValue;

            // Higher is assigned before lower, so the lower handler compares against the new
            // higher bound.
            ui_exportGraphDataHigherSpanTrackBar.Value = higherValue;
            ui_exportGraphDataLowerSpanTrackbar.Value = lowerValue;
            // For example, 3725 seconds formats as "00:01:02:05".
            ui_exportGraphDataLowerSpanTextBox.Text = TimeSpan.FromSeconds(ui_exportGraphDataLowerSpanTrackbar.Value).ToString(@"dd\:hh\:mm\:ss");
            ui_exportGraphDataHigherSpanTextBox.Text = TimeSpan.FromSeconds(ui_exportGraphDataHigherSpanTrackBar.Value).ToString(@"dd\:hh\:mm\:ss");
        }

        // PRIVATE METHODS ************************************************************************************************
        private void SetError(TextBox box, string error)
        {
            // A non-empty message shows the error icon, reverts the box's last edit, and tints the
            // box for one second. A one-shot Timer restores the colour and then disposes itself.
            if (error != string.Empty)
            {
                _errorProvider.SetIconAlignment(box, ErrorIconAlignment.MiddleLeft);
                _errorProvider.SetError(box, error);
                box.Undo();
                box.BackColor = Color.LightCoral;
                var tmr = new Timer { Interval = 1000 };
                tmr.Tick += (s, _) => { box.ResetBackColor(); tmr.Stop(); tmr.Dispose(); };
                tmr.Start();
            }
            else
            {
                box.ResetBackColor();
                _errorProvider.SetError(box, string.Empty);
            }
        }

        // GUI EVENTHANDLERS **********************************************************************************************
        private void Ui_exportGraphDataLowerSpanTrackbar_ValueChanged(object sender, EventArgs e)
        {
            // Keeps lower strictly below higher: with higher at 10, dragging lower to 10 sets it
            // to 9. That assignment raises this handler again, and the check then passes.
            if (ui_exportGraphDataLowerSpanTrackbar.Value >= ui_exportGraphDataHigherSpanTrackBar.Value)
            {
                ui_exportGraphDataLowerSpanTrackbar.Value = ui_exportGraphDataHigherSpanTrackBar.Value - 1;
            }

            ui_exportGraphDataSpanBar.StartPoint = ui_exportGraphDataLowerSpanTrackbar.Value;
            ui_exportGraphDataLowerSpanTextBox.Text = TimeSpan.FromSeconds(ui_exportGraphDataLowerSpanTrackbar.Value).ToString(@"dd\:hh\:mm\:ss");
            // Any error shown on either text box is cleared, because the trackbar now holds a
            // valid value.
            _errorProvider.Clear();
            UpdateXaxis(ui_exportGraphDataLowerSpanTrackbar.Value, ui_exportGraphDataHigherSpanTrackBar.Value);
        }

        private void Ui_exportGraphDataHigherSpanTrackBar_ValueChanged(object sender, EventArgs e)
        {
            // Mirror of the lower handler: with lower at 5, dragging higher to 5 sets it to 6.
            if (ui_exportGraphDataHigherSpanTrackBar.Value <= ui_exportGraphDataLowerSpanTrackbar.Value)
            {
                ui_exportGraphDataHigherSpanTrackBar.Value = ui_exportGraphDataLowerSpanTrackbar.Value + 1;
            }

            ui_exportGraphDataSpanBar.StopPoint = ui_exportGraphDataHigherSpanTrackBar.Value;
            ui_exportGraphDataHigherSpanTextBox.Text = TimeSpan.FromSeconds(ui_exportGraphDataHigherSpanTrackBar.Value).ToString(@"dd\:hh\:mm\:ss");
            _errorProvider.Clear();
            UpdateXaxis(ui_exportGraphDataLowerSpanTrackbar.Value, ui_exportGraphDataHigherSpanTrackBar.Value);
        }

        private void Ui_exportGraphDataSpanTextBox_Validating(object sender, CancelEventArgs e, TrackBar trackbar)
        {
            TextBox textbox = sender as TextBox;
            // Groups 1 to 4 capture optional days, hours and minutes followed by seconds, all
            // separated by colons. Group 5 captures a bare run of digits taken as seconds.
            Regex timepattern = new Regex(@"^(?:(?:(?:([0-1]?[0-3]|[0]?\d):)?([0-2]?[0-3]|[0-1]?\d):)?([0-5]?\d):)?([0-5]?\d?)$|^(\d*)$");
            Match match = timepattern.Match(textbox.Text);
            if (match.Success)
            {
                int days = match.Groups[1].Success ? int.Parse(match.Groups[1].Value) : 0;
                int hrs = match.Groups[2].Success ? int.Parse(match.Groups[2].Value) : 0;
                int mins = match.Groups[3].Success ? int.Parse(match.Groups[3].Value) : 0;
                // Input ending in a colon, such as "5:", leaves group 4 empty, which counts as 0
                // seconds.
                int secs = match.Groups[4].Success && match.Groups[4].Value != string.Empty ? int.Parse(match.Groups[4].Value) : 0;
                int parsedSecs;
                // A bare number too large for int becomes int.MaxValue, which the following lines
                // clamp to the trackbar maximum.
                secs = match.Groups[5].Success ? (int.TryParse(match.Groups[5].Value, out parsedSecs) ? parsedSecs : int.MaxValue) : secs;
                // For example, "01:02:03" gives 1 hour, 2 minutes and 3 seconds, which is 3723.
                int totalTime = days * 24 * 60 * 60 + hrs * 60 * 60 + mins * 60 + secs;
                // Clamping keeps the result inside the trackbar range, because TrackBar.Value
                // throws on an out-of-range value.
                totalTime = totalTime >= trackbar.Maximum ? trackbar.Maximum : totalTime;
                totalTime = totalTime <= trackbar.Minimum ? trackbar.Minimum : totalTime;
                textbox.Text = TimeSpan.FromSeconds(totalTime).ToString(@"dd\:hh\:mm\:ss");
                // This raises the trackbar's ValueChanged handler, which may shift the value to
                // keep the gap and then rewrites the text box.
                trackbar.Value = totalTime;
                SetError(textbox, string.Empty);
            }
            else
            {
                SetError(textbox, "Please provide time in one of following formats:\n - dd:hh:mm:ss\n - hh:mm:ss\n - mm:ss\n - ss");
            }
        }

        private void ui_exportGraphDataCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox checkbox = sender as CheckBox;
            // Unchecking the current format is undone, so one format always stays selected. The
            // handler is detached around the assignment so that it does not re-enter.
            if (checkbox.Checked == false)
            {
                checkbox.CheckedChanged -= ui_exportGraphDataCheckBox_CheckedChanged;
                checkbox.Checked = true;
                checkbox.CheckedChanged += ui_exportGraphDataCheckBox_CheckedChanged;
                return;
            }

            CheckBox[] exportDataCheckboxes = { ui_exportCANmessageCheckBoxASC, ui_exportSignalValuesCheckBox, ui_exportCANmessageCheckBoxBLF };
            CheckBox[] loggingBehaviorCheckboxes = { ui_messageNameInClearTextCheckBox, ui_signalNamesInClearTextCheckBox, ui_CompressLogDataCheckBox };
            // Clears the other formats with the handler detached, so the clearing does not
            // re-enter this method.
            foreach (CheckBox item in exportDataCheckboxes)
            {
                if (item != checkbox && item.Checked == true)
                {
                    item.CheckedChanged -= ui_exportGraphDataCheckBox_CheckedChanged;
                    item.Checked = false;
                    item.CheckedChanged += ui_exportGraphDataCheckBox_CheckedChanged;
                }
            }

            // These assignments raise ui_loggingBehaviorCheckBox_CheckedChanged, which resets the
            // logging flags in _logSettings to false.
            foreach (var item in loggingBehaviorCheckboxes)
                item.Checked = false;

            // Name options apply only to ASC and compression only to BLF, so CSV disables the
            // whole logging group.
            var enable = ui_exportCANmessageCheckBoxASC.Checked;
            var enableBLF = ui_exportCANmessageCheckBoxBLF.Checked;
            ui_loggingBehaviourGroupBox.Enabled = enable | enableBLF;
            ui_messageNameInClearTextCheckBox.Enabled = enable;
            ui_signalNamesInClearTextCheckBox.Enabled = enable;
            ui_CompressLogDataCheckBox.Enabled = enableBLF;
            // Only one format can be checked at this point, and the nested conditional maps it to
            // its mode number.
            _logSettings.ExportMode = ui_exportCANmessageCheckBoxBLF.Checked ? 3
                                    : ui_exportSignalValuesCheckBox.Checked ? 2
                                    : 1;
        }

        private void ui_loggingBehaviorCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // All three flags are copied on every change, so _logSettings always matches the
            // checkboxes.
            _logSettings.MessageNamesInClearText = ui_messageNameInClearTextCheckBox.Checked;
            _logSettings.SignalsInClearText = ui_signalNamesInClearTextCheckBox.Checked;
            _logSettings.CompressLogDataBLF = ui_CompressLogDataCheckBox.Checked;
        }
        private void ui_ExportGraphDataHelpButton_Click(object sender, EventArgs e)
        {
            // Opens the help topic stored in _helpFilePath in the compiled help file.
            Help.ShowHelp(this, "Documentation\\CanTraceHelp.chm", HelpNavigator.Topic, _helpFilePath);
        }

        private void ExportGraphDataForm_KeyDown(object sender, KeyEventArgs e)
        {
            // The designer sets KeyPreview, so F1 reaches this handler even while a child control
            // has focus.
            if (e.KeyCode == Keys.F1)
            {
                Help.ShowHelp(this, "Documentation\\CanTraceHelp.chm", HelpNavigator.Topic, _helpFilePath);
            }
        }

        private void ui_exportGraphDataTextBox_Enter(object sender, EventArgs e)
        {
            // Entering a box clears any leftover error icon and tint from a failed validation.
            TextBox textBox = sender as TextBox;
            SetError(textBox, string.Empty);
        }
    }
}
