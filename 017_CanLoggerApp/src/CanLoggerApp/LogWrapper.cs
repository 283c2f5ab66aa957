/*
 * Two modal licence dialogs work together. The expired-evaluation dialog shows a caller-given
 * message and hardware text, and its import button opens the key-entry dialog, whose result it
 * turns into its own. The key-entry dialog trims the typed key and stores it under the current
 * user's registry as a new numbered value. It then reports OK when the key is stored, No when it
 * is rejected or storing fails, and Cancel when the user backs out.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Timers;
using log4net;
using log4net.Config;

namespace CanLoggerApp
{
    public class LicenseExpiredForm : Form
    {
        private string msg;
        private string hw;
        private System.ComponentModel.IContainer components;
        private Label ui_messageLabel;
        private ModernButtonDefault ui_cancelButton;
        private Label ui_hardwareLabel;
        private ModernButtonDefault ui_closeButton;
        private LinkLabel ui_linkToWebsite;

        /// <summary>
        /// The texts are held in fields and copied into the labels on Load, so the designer
        /// defaults stay in place until the form is shown.
        /// </summary>
        public LicenseExpiredForm(string message, string hardware)
        {
            InitializeComponent();
            msg = message;
            hw = hardware;
        }

        private void LicenseExpired_Load(object sender, EventArgs e)
        {
            ui_messageLabel.Text = msg;
            ui_hardwareLabel.Text = hw;
            // The two buttons are moved below the hardware label, replacing their designer
            // positions. With the defaults, Close lands at (10, 70+30+20 = 120) and Import License
            // at (10+75+10 = 95, 120).
            ui_closeButton.Location = new System.Drawing.Point(ui_messageLabel.Left, ui_hardwareLabel.Location.Y + ui_hardwareLabel.Height + 20);
            ui_cancelButton.Location = new System.Drawing.Point(ui_closeButton.Location.X + ui_closeButton.Width + 10, ui_closeButton.Location.Y);
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Cancel and No from the key dialog both become No, and OK stays OK. Setting a result
        /// closes this modal form. Any other result leaves it as None, so the form stays open.
        /// </summary>
        private void okButton_Click(object sender, EventArgs e)
        {
            AddLicenseKey licenseKeyForm = new AddLicenseKey();
            switch (licenseKeyForm.ShowDialog(this))
            {
                case DialogResult.Cancel:
                    DialogResult = DialogResult.No;
                    break;
                case DialogResult.OK:
                    DialogResult = DialogResult.OK;
                    break;
                case DialogResult.No:
                    DialogResult = DialogResult.No;
                    break;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ui_messageLabel = new Label();
            ui_closeButton = new ModernButtonDefault();
            ui_cancelButton = new ModernButtonDefault();
            ui_hardwareLabel = new Label();
            ui_linkToWebsite = new LinkLabel();
            SuspendLayout();
            // 
            // ui_messageLabel
            // 
            ui_messageLabel.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            ui_messageLabel.Location = new System.Drawing.Point(10, 10);
            ui_messageLabel.Name = "ui_messageLabel";
            ui_messageLabel.Size = new System.Drawing.Size(385, 30);
            ui_messageLabel.TabIndex = 0;
            ui_messageLabel.Text = "Your CANtrace evaluation period has ended. \r\nTo keep using CANtrace please buy a full license from out website:";
            // 
            // ui_closeButton
            // 
            ui_closeButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ui_closeButton.BackColor = System.Drawing.SystemColors.Control;
            ui_closeButton.Location = new System.Drawing.Point(209, 148);
            ui_closeButton.Name = "ui_closeButton";
            ui_closeButton.Size = new System.Drawing.Size(75, 25);
            ui_closeButton.TabIndex = 1;
            ui_closeButton.Text = "Close";
            ui_closeButton.UseVisualStyleBackColor = false;
            ui_closeButton.Click += new EventHandler(cancelButton_Click);
            // 
            // ui_cancelButton
            // 
            ui_cancelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ui_cancelButton.BackColor = System.Drawing.SystemColors.Control;
            ui_cancelButton.DialogResult = DialogResult.Cancel;
            ui_cancelButton.Location = new System.Drawing.Point(294, 148);
            ui_cancelButton.Name = "ui_cancelButton";
            ui_cancelButton.Size = new System.Drawing.Size(100, 25);
            ui_cancelButton.TabIndex = 2;
            ui_cancelButton.Text = "Import License";
            ui_cancelButton.UseVisualStyleBackColor = false;
            ui_cancelButton.Click += new EventHandler(okButton_Click);
            // 
            // ui_hardwareLabel
            // 
            ui_hardwareLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            ui_hardwareLabel.Location = new System.Drawing.Point(10, 70);
            ui_hardwareLabel.Name = "ui_hardwareLabel";
            ui_hardwareLabel.Size = new System.Drawing.Size(385, 30);
            ui_hardwareLabel.TabIndex = 3;
            ui_hardwareLabel.Text = "Your current used hardware is:";
            // 
            // ui_linkToWebsite
            // 
            ui_linkToWebsite.AutoSize = true;
            ui_linkToWebsite.Location = new System.Drawing.Point(10, 40);
            ui_linkToWebsite.Name = "ui_linkToWebsite";
            ui_linkToWebsite.Size = new System.Drawing.Size(190, 13);
            ui_linkToWebsite.TabIndex = 4;
            ui_linkToWebsite.TabStop = true;
            ui_linkToWebsite.Text = "https://www.vendor.example/solutions/cantrace/";
            // 
            // LicenseExpiredForm
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = System.Drawing.SystemColors.Window;
            ClientSize = new System.Drawing.Size(404, 181);
            ControlBox = false;
            Controls.Add(ui_linkToWebsite);
            Controls.Add(ui_hardwareLabel);
            Controls.Add(ui_cancelButton);
            Controls.Add(ui_closeButton);
            Controls.Add(ui_messageLabel);
            Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "LicenseExpiredForm";
            StartPosition = FormStartPosition.CenterParent;
            Text = "Evaluation Expired";
            Load += new EventHandler(LicenseExpired_Load);
            ResumeLayout(false);
            PerformLayout();
        }
    }
    public class AddLicenseKey : Form
    {
        /// <summary>
        /// The vendor's key under HKEY_CURRENT_USER, and below it the licence keys, as values
        /// named "1" to "n". The License Manager and the licence check read them there.
        /// </summary>
        public const string VendorRegistryKey = "SOFTWARE\\Example Vendor";
        public const string LicensesRegistryKey = VendorRegistryKey + "\\CANtrace\\Licenses";

        private System.ComponentModel.IContainer components;
        private ModernTextBox ui_licenseKeyTextBox;
        private Label ui_descriptionLabel;
        private ModernButtonDefault ui_okButton;
        private ModernButtonDefault ui_cancelButton;

        public AddLicenseKey()
        {
            InitializeComponent();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            try
            {
                // Opens the licences key, or creates it if absent, with read-write access to the
                // whole subtree.
                Microsoft.Win32.RegistryKey regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(LicensesRegistryKey,
                Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree);
                if (regkey == null)
                {
                    throw new Exception("Error opening/creating Licenses subRegKey");
                }

                // Trimming goes through LICENSE, so the text box now shows the trimmed key as
                // well.
                LICENSE = LICENSE.Trim();
                // Only trimmed keys of 9 to 100 characters are stored. An 8-character key is
                // refused.
                if (LICENSE.Length >= 9 && LICENSE.Length <= 100)
                {
                    // The new value is named one past the current count. With values "1" and "2"
                    // present, the key is stored as "3".
                    var n = regkey.ValueCount;
                    n += 1;
                    regkey.SetValue(n.ToString(), LICENSE);
                    DialogResult = DialogResult.OK;
                }
                else
                {
                    ModernMessageBox.Show("No valid key.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    ui_licenseKeyTextBox.Text = "";
                    DialogResult = DialogResult.No;
                }
            }
            catch (Exception exc)
            {
                // The full exception text is shown in the message, and answering Yes also copies
                // it to the clipboard.
                if (ModernMessageBox.Show("Failed to add license.\n" +
                    "Please send below log and your operating system information to support@vendor.example\n" +
                    "Click Yes button to copy log to clipboard.\n" +
                    "Thank you.\n" +
                    "--- log ---\n" + exc.ToString(), "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Hand) == DialogResult.Yes)
                {
                    Clipboard.SetText(exc.ToString());
                }

                DialogResult = DialogResult.No;
            }
            // The dialog closes in every branch. A rejected key therefore ends it with No rather
            // than letting the user retry.
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// Reads and writes the text box directly, with no separate stored copy.
        /// </summary>
        private string LICENSE { get => ui_licenseKeyTextBox.Text; set => ui_licenseKeyTextBox.Text = value; }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ui_licenseKeyTextBox = new ModernTextBox();
            ui_descriptionLabel = new Label();
            ui_okButton = new ModernButtonDefault();
            ui_cancelButton = new ModernButtonDefault();
            SuspendLayout();
            // 
            // ui_licenseKeyTextBox
            // 
            ui_licenseKeyTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ui_licenseKeyTextBox.Location = new System.Drawing.Point(10, 31);
            ui_licenseKeyTextBox.Name = "ui_licenseKeyTextBox";
            ui_licenseKeyTextBox.Size = new System.Drawing.Size(345, 22);
            ui_licenseKeyTextBox.TabIndex = 0;
            // 
            // ui_descriptionLabel
            // 
            ui_descriptionLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ui_descriptionLabel.Location = new System.Drawing.Point(10, 10);
            ui_descriptionLabel.Name = "ui_descriptionLabel";
            ui_descriptionLabel.Size = new System.Drawing.Size(99, 16);
            ui_descriptionLabel.TabIndex = 1;
            ui_descriptionLabel.Text = "License key:";
            // 
            // ui_okButton
            // 
            ui_okButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ui_okButton.BackColor = System.Drawing.SystemColors.Control;
            ui_okButton.Location = new System.Drawing.Point(200, 59);
            ui_okButton.Name = "ui_okButton";
            ui_okButton.Size = new System.Drawing.Size(75, 25);
            ui_okButton.TabIndex = 2;
            ui_okButton.Text = "Activate";
            ui_okButton.IsMainButton = true;
            ui_okButton.UseVisualStyleBackColor = false;
            ui_okButton.Click += new EventHandler(btnOK_Click);
            // 
            // ui_cancelButton
            // 
            ui_cancelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ui_cancelButton.BackColor = System.Drawing.SystemColors.Control;
            ui_cancelButton.Location = new System.Drawing.Point(280, 59);
            ui_cancelButton.Name = "ui_cancelButton";
            ui_cancelButton.Size = new System.Drawing.Size(75, 25);
            ui_cancelButton.TabIndex = 3;
            ui_cancelButton.Text = "Cancel";
            ui_cancelButton.UseVisualStyleBackColor = false;
            ui_cancelButton.Click += new EventHandler(btnCancel_Click);
            // 
            // AddLicenseKey
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = System.Drawing.SystemColors.Window;
            ClientSize = new System.Drawing.Size(364, 91);
            Controls.Add(ui_cancelButton);
            Controls.Add(ui_okButton);
            Controls.Add(ui_descriptionLabel);
            Controls.Add(ui_licenseKeyTextBox);
            Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "AddLicenseKey";
            ShowIcon = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = "Add License Key";
            TopMost = true;
            ResumeLayout(false);
            PerformLayout();
        }
    }

}
