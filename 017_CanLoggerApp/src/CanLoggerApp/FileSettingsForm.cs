using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using ConfXMLFileDef;

namespace CanLoggerApp
{
    /// <summary>
    /// The Logging Settings dialog: the trace file (its extension picks the format: .asc, .txt
    /// and .log text, .csv, .blf), overwrite, the database texts written with each frame, BLF
    /// compression and the logging switch. OK writes them to the settings and sets IsOk; Cancel
    /// clears IsOk and changes nothing else.
    /// </summary>
    public class FileSettingsForm : Form
    {
        public CheckBox LoggingActive;

        private readonly LoggingSettings _settings;
        private ModernTextBox ui_fileNameTextBox;
        private ModernButtonDefault ui_browseButton;
        private CheckBox ui_overwriteCheckBox;
        private CheckBox ui_useDatabaseCheckBox;
        private CheckBox ui_messageNamesCheckBox;
        private CheckBox ui_signalsCheckBox;
        private CheckBox ui_compressionCheckBox;
        private ModernButtonDefault ui_okButton;
        private ModernButtonDefault ui_cancelButton;

        public FileSettingsForm(LoggingSettings settings)
        {
            _settings = settings;
            InitializeComponent();
            LoggingActive.Checked = settings.LoggingActive;
            ui_fileNameTextBox.Text = settings.UserSelectedFileName;
            ui_overwriteCheckBox.Checked = settings.OverwriteFile;
            ui_useDatabaseCheckBox.Checked = settings.UseDatabase;
            ui_messageNamesCheckBox.Checked = settings.MessageNamesInClearText;
            ui_signalsCheckBox.Checked = settings.SignalsInClearText;
            ui_compressionCheckBox.Checked = settings.ApplyCompressionBLF;
            UpdateDatabaseChoices(this, EventArgs.Empty);
        }

        private void UpdateDatabaseChoices(object sender, EventArgs e)
        {
            ui_messageNamesCheckBox.Enabled = ui_useDatabaseCheckBox.Checked;
            ui_signalsCheckBox.Enabled = ui_useDatabaseCheckBox.Checked;
        }

        private void ui_browseButton_Click(object sender, EventArgs e)
        {
            using (SaveFileDialog dialog = new SaveFileDialog())
            {
                dialog.Filter = "ASCII trace (*.asc)|*.asc|CSV (*.csv)|*.csv|Text (*.txt)|*.txt|Log (*.log)|*.log|Binary logging format (*.blf)|*.blf";
                dialog.OverwritePrompt = false;
                dialog.FileName = ui_fileNameTextBox.Text;
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    ui_fileNameTextBox.Text = dialog.FileName;
                }
            }
        }

        private void ui_okButton_Click(object sender, EventArgs e)
        {
            string fileName = ui_fileNameTextBox.Text.Trim();
            string folder = fileName.Length == 0 ? null : Path.GetDirectoryName(fileName);
            if (Path.GetFileName(fileName).Length == 0 || string.IsNullOrEmpty(folder) || !Directory.Exists(folder))
            {
                ModernMessageBox.Show(this, "Choose a log file in an existing folder.", "Logging Settings",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            _settings.UserSelectedFileName = fileName;
            _settings.LoggingActive = LoggingActive.Checked;
            _settings.OverwriteFile = ui_overwriteCheckBox.Checked;
            _settings.UseDatabase = ui_useDatabaseCheckBox.Checked;
            _settings.MessageNamesInClearText = ui_messageNamesCheckBox.Checked;
            _settings.SignalsInClearText = ui_signalsCheckBox.Checked;
            _settings.ApplyCompressionBLF = ui_compressionCheckBox.Checked;
            _settings.IsOk = true;
            DialogResult = DialogResult.OK;
        }

        private void ui_cancelButton_Click(object sender, EventArgs e)
        {
            _settings.IsOk = false;
            DialogResult = DialogResult.Cancel;
        }

        private void InitializeComponent()
        {
            LoggingActive = new CheckBox();
            ui_fileNameTextBox = new ModernTextBox();
            ui_browseButton = new ModernButtonDefault();
            ui_overwriteCheckBox = new CheckBox();
            ui_useDatabaseCheckBox = new CheckBox();
            ui_messageNamesCheckBox = new CheckBox();
            ui_signalsCheckBox = new CheckBox();
            ui_compressionCheckBox = new CheckBox();
            ui_okButton = new ModernButtonDefault();
            ui_cancelButton = new ModernButtonDefault();
            Label fileLabel = new Label();
            SuspendLayout();

            LoggingActive.AutoSize = true;
            LoggingActive.Location = new Point(10, 10);
            LoggingActive.Name = "LoggingActive";
            LoggingActive.Text = "Logging active";

            fileLabel.AutoSize = true;
            fileLabel.Location = new Point(10, 40);
            fileLabel.Text = "Log file:";

            ui_fileNameTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ui_fileNameTextBox.Location = new Point(10, 58);
            ui_fileNameTextBox.Name = "ui_fileNameTextBox";
            ui_fileNameTextBox.Size = new Size(330, 22);

            ui_browseButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            ui_browseButton.Location = new Point(345, 57);
            ui_browseButton.Name = "ui_browseButton";
            ui_browseButton.Size = new Size(75, 25);
            ui_browseButton.Text = "Browse...";
            ui_browseButton.Click += new EventHandler(ui_browseButton_Click);

            ui_overwriteCheckBox.AutoSize = true;
            ui_overwriteCheckBox.Location = new Point(10, 90);
            ui_overwriteCheckBox.Name = "ui_overwriteCheckBox";
            ui_overwriteCheckBox.Text = "Overwrite an existing file (else a number is added to the name)";

            ui_useDatabaseCheckBox.AutoSize = true;
            ui_useDatabaseCheckBox.Location = new Point(10, 115);
            ui_useDatabaseCheckBox.Name = "ui_useDatabaseCheckBox";
            ui_useDatabaseCheckBox.Text = "Use the associated databases";
            ui_useDatabaseCheckBox.CheckedChanged += new EventHandler(UpdateDatabaseChoices);

            ui_messageNamesCheckBox.AutoSize = true;
            ui_messageNamesCheckBox.Location = new Point(30, 140);
            ui_messageNamesCheckBox.Name = "ui_messageNamesCheckBox";
            ui_messageNamesCheckBox.Text = "Message names in clear text";

            ui_signalsCheckBox.AutoSize = true;
            ui_signalsCheckBox.Location = new Point(30, 165);
            ui_signalsCheckBox.Name = "ui_signalsCheckBox";
            ui_signalsCheckBox.Text = "Signals in clear text";

            ui_compressionCheckBox.AutoSize = true;
            ui_compressionCheckBox.Location = new Point(10, 190);
            ui_compressionCheckBox.Name = "ui_compressionCheckBox";
            ui_compressionCheckBox.Text = "Compress BLF files";

            ui_okButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ui_okButton.IsMainButton = true;
            ui_okButton.Location = new Point(265, 225);
            ui_okButton.Name = "ui_okButton";
            ui_okButton.Size = new Size(75, 25);
            ui_okButton.Text = "OK";
            ui_okButton.Click += new EventHandler(ui_okButton_Click);

            ui_cancelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ui_cancelButton.Location = new Point(345, 225);
            ui_cancelButton.Name = "ui_cancelButton";
            ui_cancelButton.Size = new Size(75, 25);
            ui_cancelButton.Text = "Cancel";
            ui_cancelButton.Click += new EventHandler(ui_cancelButton_Click);

            AcceptButton = ui_okButton;
            CancelButton = ui_cancelButton;
            BackColor = SystemColors.Window;
            ClientSize = new Size(430, 260);
            Controls.Add(LoggingActive);
            Controls.Add(fileLabel);
            Controls.Add(ui_fileNameTextBox);
            Controls.Add(ui_browseButton);
            Controls.Add(ui_overwriteCheckBox);
            Controls.Add(ui_useDatabaseCheckBox);
            Controls.Add(ui_messageNamesCheckBox);
            Controls.Add(ui_signalsCheckBox);
            Controls.Add(ui_compressionCheckBox);
            Controls.Add(ui_okButton);
            Controls.Add(ui_cancelButton);
            Font = new Font("Segoe UI", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "FileSettingsForm";
            ShowIcon = false;
            ShowInTaskbar = false;
            Text = "Logging Settings";
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
