/*
 * A WinForms user control for setting up log-file playback: the user picks a file, a playback
 * channel and a playback rate, and the host reads these back through the upper-case properties.
 * The channel combo box lists one entry per channel plus a leading "Determined by the Log file"
 * entry, so combo indexes run one ahead of channel numbers. Call setActivateCB before the user can
 * finish Browse. Set ASSIGNEDCANINTERFACES before setPlaybackChannels lists any channel above 0.
 * Browse remembers the last file filter in the current user's registry.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using CANLib;
using Microsoft.Win32;
using LogWrapper;
using System.Drawing;

namespace LoadLogFileCANLib
{
    public partial class LoadLogFileCtr : UserControl
    {
        /// <summary>
        /// Indexed by channel number in makeComboText and by combo index minus one in the selection
        /// handler.
        /// </summary>
        private List<IDevice> _AssignedCANInterfaces = null;
        /// <summary>
        /// A check box owned by the host. The Browse handler enables it once a file name is chosen,
        /// so it must be supplied before then.
        /// </summary>
        private CheckBox ActivatecheckBox = null;
        /// <summary>
        /// Kept equal to the rate-recorded radio button because both click handlers go through
        /// REALTIMELOGPLAYBACK.
        /// </summary>
        private bool _realTimeLogPlayBack = false;


        public LoadLogFileCtr()
        {
            InitializeComponent();
        }

        public void setActivateCB(CheckBox activeCB)
        {
            ActivatecheckBox = activeCB;
        }

        public string LOADLOGFILENAME
        {
            get { return logFileNameTextBox.Text; }
            // Keeps the hidden text box, the visible label and its tooltip in step. The label
            // truncates long paths with an ellipsis, so the tooltip is what shows the full path.
            set { logFileNameTextBox.Text = value;
                
                ui_ToolTipLabel.Text = value;
                ui_TextBoxToolTip.SetToolTip(this.ui_ToolTipLabel, value);
                ui_ToolTipLabel.TextAlign = ContentAlignment.MiddleLeft;
            }
        }

        public int PLAYBACKCHANNEL
        {
            // This is the raw combo index, not the channel number: index 0 is the log-file entry,
            // and index 2 is channel 1.
            get { return ui_playbackChannelComboBox.SelectedIndex;  }
            set
            {
                ui_playbackChannelComboBox.SelectedIndex = value;
            }
        }

        public List<IDevice> ASSIGNEDCANINTERFACES
        {
            set { _AssignedCANInterfaces = value; }
        }

        /// <summary>
        /// Adds numChannels + 1 entries, for i = -1 up to numChannels - 1. For example, 3 gives the
        /// log-file entry, then channels 0, 1 and 2. Clearing first stops repeated calls from
        /// stacking duplicates.
        /// </summary>
        public void setPlaybackChannels(int numChannels)
        {
            ui_playbackChannelComboBox.Items.Clear();
            for (int i = -1; i < numChannels; i++)
            {
                ui_playbackChannelComboBox.Items.Add(makeComboText(i));
            }
        }

        string makeComboText(int index)
        {
            // Indexes -1 and 0 never read _AssignedCANInterfaces. Higher channels are marked first
            // by device type, then by plug state.
            if (index == -1)
            {
                return " Determined by the Log file";
            }
            else if (index == 0)
            {
                return string.Format(" {0} - Display Only", index);
            }
            else if (_AssignedCANInterfaces[index].GetType() == typeof(UnAssignedDevice) )
            {
                return string.Format(" {0} - Not Available", index);
            }
            else if (_AssignedCANInterfaces[index].isPluggedIn == false)
            {
                return string.Format(" {0} - CAN Bus (Unplugged)", index);
            }
            else
            {
                return string.Format(" {0} - CAN Bus", index);
            }
        }

        private void browseBtn_Click(object sender, EventArgs e)
        {
            OpenFileDialog openFileDialog = new OpenFileDialog();
            openFileDialog.RestoreDirectory = true;
            openFileDialog.CheckFileExists = true;
            openFileDialog.DefaultExt = "txt";
            openFileDialog.RestoreDirectory = true;

            RegistryKey rk = null;
            try
            {
                    // Reads the last filter used, 1-based. Only 1 or 2 match the two filter
                    // entries; any other value falls back to 1. If the key is missing it is
                    // created with 1. A registry error is only shown, and the dialog still opens.
                    rk = Registry.CurrentUser.OpenSubKey("SOFTWARE\\RenneRa\\CANtrace", RegistryKeyPermissionCheck.ReadSubTree);
                if (rk != null)
                { // Key exist
                    int fi = Convert.ToInt32(rk.GetValue("LogPlaybackFileType"));
                    if (fi >= 1 && fi <= 2)
                        openFileDialog.FilterIndex = fi;
                    else
                        openFileDialog.FilterIndex = 1;
                }
                else
                { // Key doesn't exists
                    rk = Registry.CurrentUser.CreateSubKey("SOFTWARE\\RenneRa\\CANtrace", RegistryKeyPermissionCheck.ReadWriteSubTree);
                    rk.SetValue("LogPlaybackFileType", 1);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(" CANtrace couldn't read/create registry key. " + ex.ToString() +
                    "", "Error",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Stop,
                    MessageBoxDefaultButton.Button1,
                    0); // 0 = Left to right text direction
            }

            // Sets the filter after FilterIndex; the two entries here are what FilterIndex 1 and 2
            // refer to.
            openFileDialog.Filter = "CANtrace Log Files|*.asc;*.blf;*.txt|All Files|*.*";
            if (openFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                logFileNameTextBox.Text = openFileDialog.FileName;
                ui_ToolTipLabel.Text = logFileNameTextBox.Text;
                ui_TextBoxToolTip.SetToolTip(this.ui_ToolTipLabel, logFileNameTextBox.Text);
                if (openFileDialog.FileName != "")
                {
                    ActivatecheckBox.Enabled = true;
                    try
                    {
                        rk = Registry.CurrentUser.CreateSubKey("SOFTWARE\\RenneRa\\CANtrace", RegistryKeyPermissionCheck.ReadWriteSubTree);
                        // Saves the filter the user ended on, so the next Browse opens with it.
                        rk.SetValue("LogPlaybackFileType", openFileDialog.FilterIndex);
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(" CANtrace couldn't read/create registry key. " + ex.ToString() +
                            "", "Error",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Stop,
                            MessageBoxDefaultButton.Button1,
                            0); // 0 = Left to right text direction
                    }
                }
                else
                    ActivatecheckBox.Enabled = false;

            }
        }

        public bool REALTIMELOGPLAYBACK 
        {
            // Sets the field and the radio button together in one assignment.
            set { ui_radioButtonAtTheRateRecorded.Checked = _realTimeLogPlayBack = value; }
            get { return _realTimeLogPlayBack; }
        }

        void radioButtonAsFastAsPossibleClick(object sender, EventArgs e)
        {
            REALTIMELOGPLAYBACK = false;
        }

        void radioButtonAtTheRateRecordedClick(object sender, EventArgs e)
        {
            REALTIMELOGPLAYBACK = true;
        }

        private void playbackChannelCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            int index = ui_playbackChannelComboBox.SelectedIndex;
            // The log-file entry sits at index 0, so index i stands for channel i - 1. Selecting
            // an unassigned channel jumps back to the first entry. Indexes 0 and 1 are never
            // checked.
            if (index > 1 && _AssignedCANInterfaces[index - 1].GetType() == typeof(UnAssignedDevice))
            {
                ui_playbackChannelComboBox.SelectedIndex = 0;
            }
        }

    }
}
