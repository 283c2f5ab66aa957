/*
 * Shows a time-to-live spinner in milliseconds and exposes its value as an integer, with an option
 * to disable editing.
 */
using System;
using System.Windows.Forms;

namespace CanCommon
{
    public delegate void UpdateSignalListDelegate();

    public partial class DataSignalSettingsCtrl : UserControl
    {

        public DataSignalSettingsCtrl()
        {
            InitializeComponent();
            
            // Sets a default of 1000 ms; the spinner allows 0 to 1000000 in steps of 100.
            ui_txtTimeToLive.Text = "1000";

        }

        /// <summary>
        /// The length of time the message is 'valid'. In milliseconds.
        /// </summary>
        public int TimeToLive
        {
            get { return Convert.ToInt32(ui_txtTimeToLive.Value); }
            // Values outside 0 to 1000000 make the spinner throw ArgumentOutOfRangeException.
            set { ui_txtTimeToLive.Value = Convert.ToDecimal(value); }
        }

        internal void EnableTimeToLive(bool value)
        {
            ui_txtTimeToLive.Enabled = value;
        }
    }

}
