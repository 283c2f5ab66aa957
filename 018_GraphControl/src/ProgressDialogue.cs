using System.Drawing;
using System.Windows.Forms;

namespace GraphControl
{
    /// <summary>
    /// Modal progress window for a background job. The owner moves the bar through
    /// ProgressBarValue and closes the window when the job is done; the Cancel button closes it
    /// with DialogResult.Cancel.
    /// </summary>
    public class ProgressDialogue : Form
    {
        private readonly Label _description = new Label { Location = new Point(12, 12), Size = new Size(360, 20) };
        private readonly ProgressBar _progressBar = new ProgressBar { Location = new Point(12, 36), Size = new Size(360, 23) };
        private readonly Button _cancelButton = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(297, 68), Size = new Size(75, 23) };

        public ProgressDialogue()
        {
            ClientSize = new Size(384, 103);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            CancelButton = _cancelButton;
            Controls.AddRange(new Control[] { _description, _progressBar, _cancelButton });
        }

        public string Description
        {
            get { return _description.Text; }
            set { _description.Text = value; }
        }

        public int ProgressBarMax
        {
            get { return _progressBar.Maximum; }
            set { _progressBar.Maximum = value; }
        }

        /// <summary>Values past ProgressBarMax fill the bar.</summary>
        public int ProgressBarValue
        {
            get { return _progressBar.Value; }
            set { _progressBar.Value = System.Math.Min(System.Math.Max(value, _progressBar.Minimum), _progressBar.Maximum); }
        }
    }
}
