using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace CanLoggerApp
{
    /// <summary>
    /// The Database Logging Settings dialog: the folder where each message that an associated
    /// database knows gets its own CSV file, whether that logging is active and whether all known
    /// messages are logged. OK writes them to the logger.
    /// </summary>
    public class DbcLogSettingsForm : Form
    {
        private readonly DBCMessageLogger.DBCMessageLogger _logger;
        private CheckBox ui_activeCheckBox;
        private CheckBox ui_allKnownCheckBox;
        private ModernTextBox ui_folderTextBox;
        private ModernButtonDefault ui_browseButton;
        private ModernButtonDefault ui_okButton;
        private ModernButtonDefault ui_cancelButton;

        public DbcLogSettingsForm(DBCMessageLogger.DBCMessageLogger logger)
        {
            _logger = logger;
            InitializeComponent();
            ui_activeCheckBox.Checked = logger.IsActivated;
            ui_allKnownCheckBox.Checked = logger.IsLoggingAllKnownMessages;
            ui_folderTextBox.Text = logger.DestinationDirectory ?? "";
        }

        private void ui_browseButton_Click(object sender, EventArgs e)
        {
            using (FolderBrowserDialog dialog = new FolderBrowserDialog())
            {
                dialog.SelectedPath = ui_folderTextBox.Text;
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    ui_folderTextBox.Text = dialog.SelectedPath;
                }
            }
        }

        private void ui_okButton_Click(object sender, EventArgs e)
        {
            string folder = ui_folderTextBox.Text.Trim();
            if (ui_activeCheckBox.Checked && !Directory.Exists(folder))
            {
                ModernMessageBox.Show(this, "Choose an existing folder for the message files.", "Database Logging Settings",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            _logger.DestinationDirectory = folder;
            _logger.IsActivated = ui_activeCheckBox.Checked;
            _logger.IsLoggingAllKnownMessages = ui_allKnownCheckBox.Checked;
            DialogResult = DialogResult.OK;
        }

        private void InitializeComponent()
        {
            ui_activeCheckBox = new CheckBox();
            ui_allKnownCheckBox = new CheckBox();
            ui_folderTextBox = new ModernTextBox();
            ui_browseButton = new ModernButtonDefault();
            ui_okButton = new ModernButtonDefault();
            ui_cancelButton = new ModernButtonDefault();
            Label folderLabel = new Label();
            SuspendLayout();

            ui_activeCheckBox.AutoSize = true;
            ui_activeCheckBox.Location = new Point(10, 10);
            ui_activeCheckBox.Name = "ui_activeCheckBox";
            ui_activeCheckBox.Text = "Log the messages of the associated databases";

            ui_allKnownCheckBox.AutoSize = true;
            ui_allKnownCheckBox.Location = new Point(10, 35);
            ui_allKnownCheckBox.Name = "ui_allKnownCheckBox";
            ui_allKnownCheckBox.Text = "All known messages";

            folderLabel.AutoSize = true;
            folderLabel.Location = new Point(10, 65);
            folderLabel.Text = "Folder (one CSV file per message):";

            ui_folderTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ui_folderTextBox.Location = new Point(10, 83);
            ui_folderTextBox.Name = "ui_folderTextBox";
            ui_folderTextBox.Size = new Size(330, 22);

            ui_browseButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            ui_browseButton.Location = new Point(345, 82);
            ui_browseButton.Name = "ui_browseButton";
            ui_browseButton.Size = new Size(75, 25);
            ui_browseButton.Text = "Browse...";
            ui_browseButton.Click += new EventHandler(ui_browseButton_Click);

            ui_okButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ui_okButton.IsMainButton = true;
            ui_okButton.Location = new Point(265, 120);
            ui_okButton.Name = "ui_okButton";
            ui_okButton.Size = new Size(75, 25);
            ui_okButton.Text = "OK";
            ui_okButton.Click += new EventHandler(ui_okButton_Click);

            ui_cancelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ui_cancelButton.DialogResult = DialogResult.Cancel;
            ui_cancelButton.Location = new Point(345, 120);
            ui_cancelButton.Name = "ui_cancelButton";
            ui_cancelButton.Size = new Size(75, 25);
            ui_cancelButton.Text = "Cancel";

            AcceptButton = ui_okButton;
            CancelButton = ui_cancelButton;
            BackColor = SystemColors.Window;
            ClientSize = new Size(430, 155);
            Controls.Add(ui_activeCheckBox);
            Controls.Add(ui_allKnownCheckBox);
            Controls.Add(folderLabel);
            Controls.Add(ui_folderTextBox);
            Controls.Add(ui_browseButton);
            Controls.Add(ui_okButton);
            Controls.Add(ui_cancelButton);
            Font = new Font("Segoe UI", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "DbcLogSettingsForm";
            StartPosition = FormStartPosition.CenterParent;
            ShowIcon = false;
            ShowInTaskbar = false;
            Text = "Database Logging Settings";
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
