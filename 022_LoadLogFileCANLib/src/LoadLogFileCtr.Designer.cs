namespace LoadLogFileCANLib
{
    partial class LoadLogFileCtr
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;


        #region Component Designer generated code

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.logFileNameTextBox = new System.Windows.Forms.TextBox();
            this.ui_browseButton = new System.Windows.Forms.Button();
            this.ui_logFilePathLabel = new System.Windows.Forms.Label();
            this.ui_radioButtonAsFastAsPossible = new System.Windows.Forms.RadioButton();
            this.ui_radioButtonAtTheRateRecorded = new System.Windows.Forms.RadioButton();
            this.ui_playbackRateGroupBox = new System.Windows.Forms.GroupBox();
            this.ui_playbackChannelComboBox = new System.Windows.Forms.ComboBox();
            this.ui_playbackChannelLabel = new System.Windows.Forms.Label();
            this.ui_TextBoxToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.ui_ToolTipLabel = new System.Windows.Forms.Label();
            this.ui_playbackRateGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // logFileNameTextBox
            // 
            this.logFileNameTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.logFileNameTextBox.Enabled = false;
            this.logFileNameTextBox.Location = new System.Drawing.Point(12, 63);
            this.logFileNameTextBox.Name = "logFileNameTextBox";
            this.logFileNameTextBox.Size = new System.Drawing.Size(62, 22);
            this.logFileNameTextBox.TabIndex = 0;
            this.logFileNameTextBox.Visible = false;
            // 
            // ui_browseButton
            // 
            this.ui_browseButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ui_browseButton.BackColor = System.Drawing.SystemColors.Control;
            this.ui_browseButton.Location = new System.Drawing.Point(275, 63);
            this.ui_browseButton.Name = "ui_browseButton";
            this.ui_browseButton.Size = new System.Drawing.Size(75, 25);
            this.ui_browseButton.TabIndex = 1;
            this.ui_browseButton.Text = "Browse...";
            this.ui_browseButton.UseVisualStyleBackColor = false;
            this.ui_browseButton.Click += new System.EventHandler(this.browseBtn_Click);
            // 
            // ui_logFilePathLabel
            // 
            this.ui_logFilePathLabel.AutoSize = true;
            this.ui_logFilePathLabel.Location = new System.Drawing.Point(1, 41);
            this.ui_logFilePathLabel.Name = "ui_logFilePathLabel";
            this.ui_logFilePathLabel.Size = new System.Drawing.Size(129, 13);
            this.ui_logFilePathLabel.TabIndex = 2;
            this.ui_logFilePathLabel.Text = "Log file name and path:";
            // 
            // ui_radioButtonAsFastAsPossible
            // 
            this.ui_radioButtonAsFastAsPossible.Checked = true;
            this.ui_radioButtonAsFastAsPossible.Location = new System.Drawing.Point(10, 15);
            this.ui_radioButtonAsFastAsPossible.Name = "ui_radioButtonAsFastAsPossible";
            this.ui_radioButtonAsFastAsPossible.Size = new System.Drawing.Size(130, 21);
            this.ui_radioButtonAsFastAsPossible.TabIndex = 3;
            this.ui_radioButtonAsFastAsPossible.TabStop = true;
            this.ui_radioButtonAsFastAsPossible.Text = "As fast as possible";
            this.ui_radioButtonAsFastAsPossible.UseVisualStyleBackColor = true;
            this.ui_radioButtonAsFastAsPossible.Click += new System.EventHandler(this.radioButtonAsFastAsPossibleClick);
            // 
            // ui_radioButtonAtTheRateRecorded
            // 
            this.ui_radioButtonAtTheRateRecorded.Location = new System.Drawing.Point(10, 41);
            this.ui_radioButtonAtTheRateRecorded.Name = "ui_radioButtonAtTheRateRecorded";
            this.ui_radioButtonAtTheRateRecorded.Size = new System.Drawing.Size(130, 21);
            this.ui_radioButtonAtTheRateRecorded.TabIndex = 4;
            this.ui_radioButtonAtTheRateRecorded.TabStop = true;
            this.ui_radioButtonAtTheRateRecorded.Text = "At the rate recorded";
            this.ui_radioButtonAtTheRateRecorded.UseVisualStyleBackColor = true;
            this.ui_radioButtonAtTheRateRecorded.Click += new System.EventHandler(this.radioButtonAtTheRateRecordedClick);
            // 
            // ui_playbackRateGroupBox
            // 
            this.ui_playbackRateGroupBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ui_playbackRateGroupBox.Controls.Add(this.ui_radioButtonAtTheRateRecorded);
            this.ui_playbackRateGroupBox.Controls.Add(this.ui_radioButtonAsFastAsPossible);
            this.ui_playbackRateGroupBox.Location = new System.Drawing.Point(1, 96);
            this.ui_playbackRateGroupBox.Name = "ui_playbackRateGroupBox";
            this.ui_playbackRateGroupBox.Size = new System.Drawing.Size(348, 70);
            this.ui_playbackRateGroupBox.TabIndex = 7;
            this.ui_playbackRateGroupBox.TabStop = false;
            this.ui_playbackRateGroupBox.Text = "Log Playback Rate";
            // 
            // ui_playbackChannelComboBox
            // 
            this.ui_playbackChannelComboBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ui_playbackChannelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ui_playbackChannelComboBox.FormattingEnabled = true;
            this.ui_playbackChannelComboBox.Location = new System.Drawing.Point(111, 10);
            this.ui_playbackChannelComboBox.Name = "ui_playbackChannelComboBox";
            this.ui_playbackChannelComboBox.Size = new System.Drawing.Size(154, 21);
            this.ui_playbackChannelComboBox.TabIndex = 5;
            this.ui_playbackChannelComboBox.SelectedIndexChanged += new System.EventHandler(this.playbackChannelCombo_SelectedIndexChanged);
            // 
            // ui_playbackChannelLabel
            // 
            this.ui_playbackChannelLabel.Location = new System.Drawing.Point(1, 10);
            this.ui_playbackChannelLabel.Name = "ui_playbackChannelLabel";
            this.ui_playbackChannelLabel.Size = new System.Drawing.Size(100, 21);
            this.ui_playbackChannelLabel.TabIndex = 8;
            this.ui_playbackChannelLabel.Text = "Playback Channel:";
            this.ui_playbackChannelLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // ui_ToolTipLabel
            // 
            this.ui_ToolTipLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ui_ToolTipLabel.AutoEllipsis = true;
            this.ui_ToolTipLabel.BackColor = System.Drawing.SystemColors.Control;
            this.ui_ToolTipLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ui_ToolTipLabel.ForeColor = System.Drawing.SystemColors.ControlDark;
            this.ui_ToolTipLabel.Location = new System.Drawing.Point(3, 65);
            this.ui_ToolTipLabel.Name = "ui_ToolTipLabel";
            this.ui_ToolTipLabel.Size = new System.Drawing.Size(262, 21);
            this.ui_ToolTipLabel.TabIndex = 9;
            this.ui_ToolTipLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // LoadLogFileCtr
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.Controls.Add(this.ui_ToolTipLabel);
            this.Controls.Add(this.logFileNameTextBox);
            this.Controls.Add(this.ui_playbackChannelLabel);
            this.Controls.Add(this.ui_playbackChannelComboBox);
            this.Controls.Add(this.ui_playbackRateGroupBox);
            this.Controls.Add(this.ui_logFilePathLabel);
            this.Controls.Add(this.ui_browseButton);
            this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "LoadLogFileCtr";
            this.Size = new System.Drawing.Size(350, 168);
            this.ui_playbackRateGroupBox.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TextBox logFileNameTextBox;
        private System.Windows.Forms.Button ui_browseButton;
        private System.Windows.Forms.Label ui_logFilePathLabel;
        private System.Windows.Forms.RadioButton ui_radioButtonAsFastAsPossible;
        private System.Windows.Forms.RadioButton ui_radioButtonAtTheRateRecorded;
        private System.Windows.Forms.GroupBox ui_playbackRateGroupBox;
        private System.Windows.Forms.ComboBox ui_playbackChannelComboBox;
        private System.Windows.Forms.Label ui_playbackChannelLabel;
        private System.Windows.Forms.ToolTip ui_TextBoxToolTip;
        private System.Windows.Forms.Label ui_ToolTipLabel;
    }
}
