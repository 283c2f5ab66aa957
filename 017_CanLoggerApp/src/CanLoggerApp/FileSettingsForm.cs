using System.Windows.Forms;
using ConfXMLFileDef;

namespace CanLoggerApp
{
    /// <summary>
    /// The Logging Settings dialog. Not joined yet: it shows the logging switch off and lets
    /// nothing be changed.
    /// </summary>
    public class FileSettingsForm : Form
    {
        public CheckBox LoggingActive;

        public FileSettingsForm(LoggingSettings settings)
        {
            Text = "Logging Settings";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ClientSize = new System.Drawing.Size(300, 80);
            LoggingActive = new CheckBox { Text = "Logging active", Checked = false, Enabled = false, Location = new System.Drawing.Point(10, 10), AutoSize = true };
            Button close = new Button { Text = "Close", DialogResult = DialogResult.Cancel, Location = new System.Drawing.Point(210, 45) };
            Controls.Add(LoggingActive);
            Controls.Add(close);
            CancelButton = close;
        }
    }
}
