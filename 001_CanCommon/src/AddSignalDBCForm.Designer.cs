namespace CanCommon
{
    partial class AddSignalDBCForm
    {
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AddSignalDBCForm));
            this.Closebutton = new System.Windows.Forms.Button();
            this.AddSignalbutton = new System.Windows.Forms.Button();
            this.ui_addCloseBtn = new System.Windows.Forms.Button();
            this.btnAssDB = new System.Windows.Forms.Button();
            this.helpbutton = new System.Windows.Forms.Button();
            this.DatabaseImageList = new System.Windows.Forms.ImageList(this.components);
            this.MessagestreeView = new System.Windows.Forms.TreeView();
            this.SignallistView = new System.Windows.Forms.ListView();
            this.WarningLabel = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // Closebutton
            // 
            this.Closebutton.BackColor = System.Drawing.SystemColors.Control;
            this.Closebutton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.Closebutton.Location = new System.Drawing.Point(733, 395);
            this.Closebutton.Name = "Closebutton";
            this.Closebutton.Size = new System.Drawing.Size(75, 25);
            this.Closebutton.TabIndex = 0;
            this.Closebutton.Text = "Close";
            this.Closebutton.UseVisualStyleBackColor = false;
            // 
            // AddSignalbutton
            // 
            this.AddSignalbutton.BackColor = System.Drawing.SystemColors.Control;
            this.AddSignalbutton.Location = new System.Drawing.Point(573, 395);
            this.AddSignalbutton.Name = "AddSignalbutton";
            this.AddSignalbutton.Size = new System.Drawing.Size(75, 25);
            this.AddSignalbutton.TabIndex = 1;
            this.AddSignalbutton.Text = "Add";
            this.AddSignalbutton.UseVisualStyleBackColor = false;
            this.AddSignalbutton.Click += new System.EventHandler(this.AddSignalbutton_Click);
            // 
            // ui_addCloseBtn
            // 
            this.ui_addCloseBtn.BackColor = System.Drawing.SystemColors.Control;
            this.ui_addCloseBtn.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.ui_addCloseBtn.Location = new System.Drawing.Point(653, 395);
            this.ui_addCloseBtn.Name = "ui_addCloseBtn";
            this.ui_addCloseBtn.Size = new System.Drawing.Size(75, 25);
            this.ui_addCloseBtn.TabIndex = 4;
            this.ui_addCloseBtn.Text = "Add && close";
            this.ui_addCloseBtn.UseVisualStyleBackColor = false;
            this.ui_addCloseBtn.Click += new System.EventHandler(this.AddSignalbutton_Click);
            // 
            // btnAssDB
            // 
            this.btnAssDB.BackColor = System.Drawing.SystemColors.Control;
            this.btnAssDB.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnAssDB.Location = new System.Drawing.Point(10, 395);
            this.btnAssDB.Name = "btnAssDB";
            this.btnAssDB.Size = new System.Drawing.Size(125, 25);
            this.btnAssDB.TabIndex = 3;
            this.btnAssDB.Text = "Associate Database...";
            this.btnAssDB.UseVisualStyleBackColor = false;
            this.btnAssDB.Click += new System.EventHandler(this.btnAssDB_Click);
            // 
            // helpbutton
            // 
            this.helpbutton.BackColor = System.Drawing.SystemColors.Control;
            this.helpbutton.Location = new System.Drawing.Point(813, 395);
            this.helpbutton.Name = "helpbutton";
            this.helpbutton.Size = new System.Drawing.Size(75, 25);
            this.helpbutton.TabIndex = 2;
            this.helpbutton.Text = "Help";
            this.helpbutton.UseVisualStyleBackColor = false;
            this.helpbutton.Click += new System.EventHandler(this.helpbutton_Click);
            // 
            // DatabaseImageList
            // 
            this.DatabaseImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("DatabaseImageList.ImageStream")));
            this.DatabaseImageList.TransparentColor = System.Drawing.Color.Transparent;
            this.DatabaseImageList.Images.SetKeyName(0, "database.png");
            this.DatabaseImageList.Images.SetKeyName(1, "email.png");
            this.DatabaseImageList.Images.SetKeyName(2, "chart_line.png");
            // 
            // MessagestreeView
            // 
            this.MessagestreeView.HideSelection = false;
            this.MessagestreeView.ImageIndex = 0;
            this.MessagestreeView.ImageList = this.DatabaseImageList;
            this.MessagestreeView.Location = new System.Drawing.Point(10, 10);
            this.MessagestreeView.Margin = new System.Windows.Forms.Padding(0);
            this.MessagestreeView.Name = "MessagestreeView";
            this.MessagestreeView.SelectedImageIndex = 0;
            this.MessagestreeView.Size = new System.Drawing.Size(200, 380);
            this.MessagestreeView.TabIndex = 0;
            this.MessagestreeView.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.MessagestreeView_AfterSelect);
            // 
            // SignallistView
            // 
            this.SignallistView.FullRowSelect = true;
            this.SignallistView.HideSelection = false;
            this.SignallistView.LabelWrap = false;
            this.SignallistView.Location = new System.Drawing.Point(220, 10);
            this.SignallistView.Margin = new System.Windows.Forms.Padding(0);
            this.SignallistView.Name = "SignallistView";
            this.SignallistView.Size = new System.Drawing.Size(667, 380);
            this.SignallistView.TabIndex = 2;
            this.SignallistView.UseCompatibleStateImageBehavior = false;
            this.SignallistView.View = System.Windows.Forms.View.Details;
            this.SignallistView.DoubleClick += new System.EventHandler(this.SignallistView_DoubleClick);
            // 
            // WarningLabel
            // 
            this.WarningLabel.AutoSize = true;
            this.WarningLabel.ForeColor = System.Drawing.Color.Firebrick;
            this.WarningLabel.Location = new System.Drawing.Point(166, 395);
            this.WarningLabel.Name = "WarningLabel";
            this.WarningLabel.Size = new System.Drawing.Size(390, 26);
            this.WarningLabel.TabIndex = 5;
            this.WarningLabel.Text = "Note: Adding more than 8 signals in Single Graph View disables the Y-axis \nautomat" +
                "ically for clarity. You can still add axes manually if needed.";
            // 
            // AddSignalDBCForm
            // 
            this.AcceptButton = this.ui_addCloseBtn;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 15);
            this.BackColor = System.Drawing.SystemColors.Window;
            this.CancelButton = this.Closebutton;
            this.ClientSize = new System.Drawing.Size(897, 428);
            this.Controls.Add(this.WarningLabel);
            this.Controls.Add(this.helpbutton);
            this.Controls.Add(this.ui_addCloseBtn);
            this.Controls.Add(this.Closebutton);
            this.Controls.Add(this.SignallistView);
            this.Controls.Add(this.btnAssDB);
            this.Controls.Add(this.AddSignalbutton);
            this.Controls.Add(this.MessagestreeView);
            this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AddSignalDBCForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Add Signals";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.AddSignalDBCForm_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.AddSignalDBCForm_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button Closebutton;
        private System.Windows.Forms.Button AddSignalbutton;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ImageList DatabaseImageList;
        private System.Windows.Forms.Button helpbutton;
        private System.Windows.Forms.Button ui_addCloseBtn;
        private System.Windows.Forms.TreeView MessagestreeView;
        private System.Windows.Forms.ListView SignallistView;
        private System.Windows.Forms.Label WarningLabel;
    }
}
