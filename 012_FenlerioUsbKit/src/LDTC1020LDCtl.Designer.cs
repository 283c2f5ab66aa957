namespace Fenlerio.UsbKit {
    partial class LDTC1020LDCtl {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.InterlockYesRad = new System.Windows.Forms.RadioButton();
            this.HardwareSettingsGrp = new System.Windows.Forms.GroupBox();
            this.OptionalInputGrp = new System.Windows.Forms.GroupBox();
            this.OptionEnableChk = new System.Windows.Forms.CheckBox();
            this.PowerChk = new System.Windows.Forms.CheckBox();
            this.TrimpotPwrLbl = new System.Windows.Forms.Label();
            this.TrimpotPwrUnits = new System.Windows.Forms.Label();
            this.TrimpotPwrTxt = new System.Windows.Forms.TextBox();
            this.SetTrimpotUnits = new System.Windows.Forms.Label();
            this.SetTrimpotLbl = new System.Windows.Forms.Label();
            this.PDXferUnits = new System.Windows.Forms.Label();
            this.PDXferTxt = new System.Windows.Forms.TextBox();
            this.PDXferLbl = new System.Windows.Forms.Label();
            this.SetTrimpotTxt = new System.Windows.Forms.TextBox();
            this.PDRangeGrp = new System.Windows.Forms.GroupBox();
            this.PDRngLowRad = new System.Windows.Forms.RadioButton();
            this.PDRngHighRad = new System.Windows.Forms.RadioButton();
            this.FBModeGrp = new System.Windows.Forms.GroupBox();
            this.CPRad = new System.Windows.Forms.RadioButton();
            this.CCRad = new System.Windows.Forms.RadioButton();
            this.EnableChk = new System.Windows.Forms.CheckBox();
            this.SetPwrUnits = new System.Windows.Forms.Label();
            this.SetMaxLbl = new System.Windows.Forms.Label();
            this.SetPwrLbl = new System.Windows.Forms.Label();
            this.SetMinLbl = new System.Windows.Forms.Label();
            this.SetUnits = new System.Windows.Forms.Label();
            this.SetBar = new System.Windows.Forms.TrackBar();
            this.SetPwrTxt = new System.Windows.Forms.TextBox();
            this.InterlockNoRad = new System.Windows.Forms.RadioButton();
            this.SetLbl = new System.Windows.Forms.Label();
            this.MonitorsGrp = new System.Windows.Forms.GroupBox();
            this.PMonPwrLbl = new System.Windows.Forms.Label();
            this.PMonPwrUnits = new System.Windows.Forms.Label();
            this.PMonPwrTxt = new System.Windows.Forms.TextBox();
            this.PMonUnits = new System.Windows.Forms.Label();
            this.IMonUnits = new System.Windows.Forms.Label();
            this.PMonLbl = new System.Windows.Forms.Label();
            this.IMonLbl = new System.Windows.Forms.Label();
            this.PMonTxt = new System.Windows.Forms.TextBox();
            this.IMonTxt = new System.Windows.Forms.TextBox();
            this.ControlGrp = new System.Windows.Forms.GroupBox();
            this.SetTxt = new System.Windows.Forms.TextBox();
            this.BehaviorGrp = new System.Windows.Forms.GroupBox();
            this.InterlockLbl = new System.Windows.Forms.Label();
            this.HardwareSettingsGrp.SuspendLayout();
            this.OptionalInputGrp.SuspendLayout();
            this.PDRangeGrp.SuspendLayout();
            this.FBModeGrp.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SetBar)).BeginInit();
            this.MonitorsGrp.SuspendLayout();
            this.ControlGrp.SuspendLayout();
            this.BehaviorGrp.SuspendLayout();
            this.SuspendLayout();
            // 
            // InterlockYesRad
            // 
            this.InterlockYesRad.AutoSize = true;
            this.InterlockYesRad.Location = new System.Drawing.Point(140, 19);
            this.InterlockYesRad.Name = "InterlockYesRad";
            this.InterlockYesRad.Size = new System.Drawing.Size(43, 17);
            this.InterlockYesRad.TabIndex = 10;
            this.InterlockYesRad.TabStop = true;
            this.InterlockYesRad.Text = "Yes";
            this.InterlockYesRad.UseVisualStyleBackColor = true;
            this.InterlockYesRad.CheckedChanged += new System.EventHandler(this.InterlockYesRad_CheckedChanged);
            // 
            // HardwareSettingsGrp
            // 
            this.HardwareSettingsGrp.Controls.Add(this.OptionalInputGrp);
            this.HardwareSettingsGrp.Controls.Add(this.PowerChk);
            this.HardwareSettingsGrp.Controls.Add(this.TrimpotPwrLbl);
            this.HardwareSettingsGrp.Controls.Add(this.TrimpotPwrUnits);
            this.HardwareSettingsGrp.Controls.Add(this.TrimpotPwrTxt);
            this.HardwareSettingsGrp.Controls.Add(this.SetTrimpotUnits);
            this.HardwareSettingsGrp.Controls.Add(this.SetTrimpotLbl);
            this.HardwareSettingsGrp.Controls.Add(this.PDXferUnits);
            this.HardwareSettingsGrp.Controls.Add(this.PDXferTxt);
            this.HardwareSettingsGrp.Controls.Add(this.PDXferLbl);
            this.HardwareSettingsGrp.Controls.Add(this.SetTrimpotTxt);
            this.HardwareSettingsGrp.Controls.Add(this.PDRangeGrp);
            this.HardwareSettingsGrp.Controls.Add(this.FBModeGrp);
            this.HardwareSettingsGrp.Location = new System.Drawing.Point(0, 0);
            this.HardwareSettingsGrp.Name = "HardwareSettingsGrp";
            this.HardwareSettingsGrp.Size = new System.Drawing.Size(507, 150);
            this.HardwareSettingsGrp.TabIndex = 9;
            this.HardwareSettingsGrp.TabStop = false;
            this.HardwareSettingsGrp.Text = "Hardware Settings";
            // 
            // OptionalInputGrp
            // 
            this.OptionalInputGrp.Controls.Add(this.OptionEnableChk);
            this.OptionalInputGrp.Location = new System.Drawing.Point(339, 19);
            this.OptionalInputGrp.Name = "OptionalInputGrp";
            this.OptionalInputGrp.Size = new System.Drawing.Size(161, 68);
            this.OptionalInputGrp.TabIndex = 14;
            this.OptionalInputGrp.TabStop = false;
            this.OptionalInputGrp.Text = "Optional Inputs";
            // 
            // OptionEnableChk
            // 
            this.OptionEnableChk.AutoSize = true;
            this.OptionEnableChk.Location = new System.Drawing.Point(6, 20);
            this.OptionEnableChk.Name = "OptionEnableChk";
            this.OptionEnableChk.Size = new System.Drawing.Size(136, 17);
            this.OptionEnableChk.TabIndex = 0;
            this.OptionEnableChk.Text = "Local switch is enabled";
            this.OptionEnableChk.UseVisualStyleBackColor = true;
            // 
            // PowerChk
            // 
            this.PowerChk.AutoSize = true;
            this.PowerChk.Location = new System.Drawing.Point(287, 121);
            this.PowerChk.Name = "PowerChk";
            this.PowerChk.Size = new System.Drawing.Size(167, 17);
            this.PowerChk.TabIndex = 13;
            this.PowerChk.Text = "Convert PD Current To Power";
            this.PowerChk.UseVisualStyleBackColor = true;
            this.PowerChk.CheckedChanged += new System.EventHandler(this.PowerChk_CheckedChanged);
            // 
            // TrimpotPwrLbl
            // 
            this.TrimpotPwrLbl.AutoSize = true;
            this.TrimpotPwrLbl.Location = new System.Drawing.Point(2, 122);
            this.TrimpotPwrLbl.Name = "TrimpotPwrLbl";
            this.TrimpotPwrLbl.Size = new System.Drawing.Size(111, 13);
            this.TrimpotPwrLbl.TabIndex = 12;
            this.TrimpotPwrLbl.Text = "Equivalent PD Power:";
            // 
            // TrimpotPwrUnits
            // 
            this.TrimpotPwrUnits.AutoSize = true;
            this.TrimpotPwrUnits.Location = new System.Drawing.Point(187, 122);
            this.TrimpotPwrUnits.Margin = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.TrimpotPwrUnits.Name = "TrimpotPwrUnits";
            this.TrimpotPwrUnits.Size = new System.Drawing.Size(26, 13);
            this.TrimpotPwrUnits.TabIndex = 11;
            this.TrimpotPwrUnits.Text = "mW";
            // 
            // TrimpotPwrTxt
            // 
            this.TrimpotPwrTxt.Location = new System.Drawing.Point(119, 119);
            this.TrimpotPwrTxt.Name = "TrimpotPwrTxt";
            this.TrimpotPwrTxt.ReadOnly = true;
            this.TrimpotPwrTxt.Size = new System.Drawing.Size(65, 20);
            this.TrimpotPwrTxt.TabIndex = 10;
            this.TrimpotPwrTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // SetTrimpotUnits
            // 
            this.SetTrimpotUnits.AutoSize = true;
            this.SetTrimpotUnits.Location = new System.Drawing.Point(187, 96);
            this.SetTrimpotUnits.Margin = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.SetTrimpotUnits.Name = "SetTrimpotUnits";
            this.SetTrimpotUnits.Size = new System.Drawing.Size(32, 13);
            this.SetTrimpotUnits.TabIndex = 9;
            this.SetTrimpotUnits.Text = "µA/A";
            // 
            // SetTrimpotLbl
            // 
            this.SetTrimpotLbl.AutoSize = true;
            this.SetTrimpotLbl.Location = new System.Drawing.Point(3, 96);
            this.SetTrimpotLbl.Name = "SetTrimpotLbl";
            this.SetTrimpotLbl.Size = new System.Drawing.Size(87, 13);
            this.SetTrimpotLbl.TabIndex = 8;
            this.SetTrimpotLbl.Text = "Setpoint Trimpot:";
            // 
            // PDXferUnits
            // 
            this.PDXferUnits.AutoSize = true;
            this.PDXferUnits.Location = new System.Drawing.Point(468, 96);
            this.PDXferUnits.Margin = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.PDXferUnits.Name = "PDXferUnits";
            this.PDXferUnits.Size = new System.Drawing.Size(30, 13);
            this.PDXferUnits.TabIndex = 7;
            this.PDXferUnits.Text = "A/W";
            // 
            // PDXferTxt
            // 
            this.PDXferTxt.Location = new System.Drawing.Point(400, 93);
            this.PDXferTxt.Name = "PDXferTxt";
            this.PDXferTxt.Size = new System.Drawing.Size(65, 20);
            this.PDXferTxt.TabIndex = 7;
            this.PDXferTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.PDXferTxt.KeyDown += new System.Windows.Forms.KeyEventHandler(this.PDXferTxt_KeyDown);
            this.PDXferTxt.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.PDXferTxt_KeyPress);
            this.PDXferTxt.Leave += new System.EventHandler(this.PDXferTxt_Leave);
            // 
            // PDXferLbl
            // 
            this.PDXferLbl.AutoSize = true;
            this.PDXferLbl.Location = new System.Drawing.Point(283, 96);
            this.PDXferLbl.Name = "PDXferLbl";
            this.PDXferLbl.Size = new System.Drawing.Size(111, 13);
            this.PDXferLbl.TabIndex = 6;
            this.PDXferLbl.Text = "PD Transfer Function:";
            // 
            // SetTrimpotTxt
            // 
            this.SetTrimpotTxt.Location = new System.Drawing.Point(119, 93);
            this.SetTrimpotTxt.Name = "SetTrimpotTxt";
            this.SetTrimpotTxt.Size = new System.Drawing.Size(65, 20);
            this.SetTrimpotTxt.TabIndex = 6;
            this.SetTrimpotTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.SetTrimpotTxt.KeyDown += new System.Windows.Forms.KeyEventHandler(this.SetTrimpotTxt_KeyDown);
            this.SetTrimpotTxt.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.SetTrimpotTxt_KeyPress);
            this.SetTrimpotTxt.Leave += new System.EventHandler(this.SetTrimpotTxt_Leave);
            // 
            // PDRangeGrp
            // 
            this.PDRangeGrp.Controls.Add(this.PDRngLowRad);
            this.PDRangeGrp.Controls.Add(this.PDRngHighRad);
            this.PDRangeGrp.Location = new System.Drawing.Point(172, 19);
            this.PDRangeGrp.Name = "PDRangeGrp";
            this.PDRangeGrp.Size = new System.Drawing.Size(161, 68);
            this.PDRangeGrp.TabIndex = 5;
            this.PDRangeGrp.TabStop = false;
            this.PDRangeGrp.Text = "Photodiode Range";
            // 
            // PDRngLowRad
            // 
            this.PDRngLowRad.AutoSize = true;
            this.PDRngLowRad.Location = new System.Drawing.Point(6, 42);
            this.PDRngLowRad.Name = "PDRngLowRad";
            this.PDRngLowRad.Size = new System.Drawing.Size(85, 17);
            this.PDRngLowRad.TabIndex = 1;
            this.PDRngLowRad.TabStop = true;
            this.PDRngLowRad.Text = "Low (500µA)";
            this.PDRngLowRad.UseVisualStyleBackColor = true;
            this.PDRngLowRad.CheckedChanged += new System.EventHandler(this.PDRngLowRad_CheckedChanged);
            // 
            // PDRngHighRad
            // 
            this.PDRngHighRad.AutoSize = true;
            this.PDRngHighRad.Location = new System.Drawing.Point(6, 19);
            this.PDRngHighRad.Name = "PDRngHighRad";
            this.PDRngHighRad.Size = new System.Drawing.Size(77, 17);
            this.PDRngHighRad.TabIndex = 0;
            this.PDRngHighRad.TabStop = true;
            this.PDRngHighRad.Text = "High (5mA)";
            this.PDRngHighRad.UseVisualStyleBackColor = true;
            this.PDRngHighRad.CheckedChanged += new System.EventHandler(this.PDRngHighRad_CheckedChanged);
            // 
            // FBModeGrp
            // 
            this.FBModeGrp.Controls.Add(this.CPRad);
            this.FBModeGrp.Controls.Add(this.CCRad);
            this.FBModeGrp.Location = new System.Drawing.Point(6, 19);
            this.FBModeGrp.Name = "FBModeGrp";
            this.FBModeGrp.Size = new System.Drawing.Size(160, 68);
            this.FBModeGrp.TabIndex = 3;
            this.FBModeGrp.TabStop = false;
            this.FBModeGrp.Text = "Feedback Mode";
            // 
            // CPRad
            // 
            this.CPRad.AutoSize = true;
            this.CPRad.Location = new System.Drawing.Point(6, 42);
            this.CPRad.Name = "CPRad";
            this.CPRad.Size = new System.Drawing.Size(130, 17);
            this.CPRad.TabIndex = 1;
            this.CPRad.TabStop = true;
            this.CPRad.Text = "Constant Power Mode";
            this.CPRad.UseVisualStyleBackColor = true;
            this.CPRad.CheckedChanged += new System.EventHandler(this.CPRad_CheckedChanged);
            // 
            // CCRad
            // 
            this.CCRad.AutoSize = true;
            this.CCRad.Location = new System.Drawing.Point(6, 19);
            this.CCRad.Name = "CCRad";
            this.CCRad.Size = new System.Drawing.Size(134, 17);
            this.CCRad.TabIndex = 0;
            this.CCRad.TabStop = true;
            this.CCRad.Text = "Constant Current Mode";
            this.CCRad.UseVisualStyleBackColor = true;
            this.CCRad.CheckedChanged += new System.EventHandler(this.CCRad_CheckedChanged);
            // 
            // EnableChk
            // 
            this.EnableChk.AutoSize = true;
            this.EnableChk.Location = new System.Drawing.Point(216, 50);
            this.EnableChk.Name = "EnableChk";
            this.EnableChk.Size = new System.Drawing.Size(94, 17);
            this.EnableChk.TabIndex = 13;
            this.EnableChk.Text = "Enable Output";
            this.EnableChk.UseVisualStyleBackColor = true;
            this.EnableChk.CheckedChanged += new System.EventHandler(this.EnableChk_CheckedChanged);
            // 
            // SetPwrUnits
            // 
            this.SetPwrUnits.AutoSize = true;
            this.SetPwrUnits.Location = new System.Drawing.Point(279, 23);
            this.SetPwrUnits.Margin = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.SetPwrUnits.Name = "SetPwrUnits";
            this.SetPwrUnits.Size = new System.Drawing.Size(26, 13);
            this.SetPwrUnits.TabIndex = 12;
            this.SetPwrUnits.Text = "mW";
            // 
            // SetMaxLbl
            // 
            this.SetMaxLbl.AutoSize = true;
            this.SetMaxLbl.Location = new System.Drawing.Point(216, 70);
            this.SetMaxLbl.Name = "SetMaxLbl";
            this.SetMaxLbl.Size = new System.Drawing.Size(33, 13);
            this.SetMaxLbl.TabIndex = 3;
            this.SetMaxLbl.Text = "(Max)";
            // 
            // SetPwrLbl
            // 
            this.SetPwrLbl.AutoSize = true;
            this.SetPwrLbl.Location = new System.Drawing.Point(158, 23);
            this.SetPwrLbl.Name = "SetPwrLbl";
            this.SetPwrLbl.Size = new System.Drawing.Size(47, 13);
            this.SetPwrLbl.TabIndex = 11;
            this.SetPwrLbl.Text = "Eq. Pwr:";
            // 
            // SetMinLbl
            // 
            this.SetMinLbl.Location = new System.Drawing.Point(7, 70);
            this.SetMinLbl.Name = "SetMinLbl";
            this.SetMinLbl.Size = new System.Drawing.Size(52, 13);
            this.SetMinLbl.TabIndex = 4;
            this.SetMinLbl.Text = "(Min)";
            this.SetMinLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // SetUnits
            // 
            this.SetUnits.AutoSize = true;
            this.SetUnits.Location = new System.Drawing.Point(127, 22);
            this.SetUnits.Margin = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.SetUnits.Name = "SetUnits";
            this.SetUnits.Size = new System.Drawing.Size(20, 13);
            this.SetUnits.TabIndex = 10;
            this.SetUnits.Text = "µA";
            // 
            // SetBar
            // 
            this.SetBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            this.SetBar.LargeChange = 10;
            this.SetBar.Location = new System.Drawing.Point(59, 47);
            this.SetBar.Margin = new System.Windows.Forms.Padding(0);
            this.SetBar.Maximum = 100;
            this.SetBar.Name = "SetBar";
            this.SetBar.Size = new System.Drawing.Size(154, 45);
            this.SetBar.TabIndex = 0;
            this.SetBar.TickFrequency = 10;
            this.SetBar.Scroll += new System.EventHandler(this.SetBar_Scroll);
            // 
            // SetPwrTxt
            // 
            this.SetPwrTxt.Location = new System.Drawing.Point(211, 20);
            this.SetPwrTxt.Name = "SetPwrTxt";
            this.SetPwrTxt.ReadOnly = true;
            this.SetPwrTxt.Size = new System.Drawing.Size(65, 20);
            this.SetPwrTxt.TabIndex = 9;
            this.SetPwrTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // InterlockNoRad
            // 
            this.InterlockNoRad.AutoSize = true;
            this.InterlockNoRad.Location = new System.Drawing.Point(140, 43);
            this.InterlockNoRad.Name = "InterlockNoRad";
            this.InterlockNoRad.Size = new System.Drawing.Size(39, 17);
            this.InterlockNoRad.TabIndex = 11;
            this.InterlockNoRad.TabStop = true;
            this.InterlockNoRad.Text = "No";
            this.InterlockNoRad.UseVisualStyleBackColor = true;
            this.InterlockNoRad.CheckedChanged += new System.EventHandler(this.InterlockNoRad_CheckedChanged);
            // 
            // SetLbl
            // 
            this.SetLbl.AutoSize = true;
            this.SetLbl.Location = new System.Drawing.Point(4, 22);
            this.SetLbl.Name = "SetLbl";
            this.SetLbl.Size = new System.Drawing.Size(49, 13);
            this.SetLbl.TabIndex = 8;
            this.SetLbl.Text = "Setpoint:";
            // 
            // MonitorsGrp
            // 
            this.MonitorsGrp.Controls.Add(this.PMonPwrLbl);
            this.MonitorsGrp.Controls.Add(this.PMonPwrUnits);
            this.MonitorsGrp.Controls.Add(this.PMonPwrTxt);
            this.MonitorsGrp.Controls.Add(this.PMonUnits);
            this.MonitorsGrp.Controls.Add(this.IMonUnits);
            this.MonitorsGrp.Controls.Add(this.PMonLbl);
            this.MonitorsGrp.Controls.Add(this.IMonLbl);
            this.MonitorsGrp.Controls.Add(this.PMonTxt);
            this.MonitorsGrp.Controls.Add(this.IMonTxt);
            this.MonitorsGrp.Location = new System.Drawing.Point(0, 257);
            this.MonitorsGrp.Name = "MonitorsGrp";
            this.MonitorsGrp.Size = new System.Drawing.Size(507, 71);
            this.MonitorsGrp.TabIndex = 7;
            this.MonitorsGrp.TabStop = false;
            this.MonitorsGrp.Text = "Monitors";
            // 
            // PMonPwrLbl
            // 
            this.PMonPwrLbl.AutoSize = true;
            this.PMonPwrLbl.Location = new System.Drawing.Point(210, 45);
            this.PMonPwrLbl.Margin = new System.Windows.Forms.Padding(0);
            this.PMonPwrLbl.Name = "PMonPwrLbl";
            this.PMonPwrLbl.Size = new System.Drawing.Size(19, 13);
            this.PMonPwrLbl.TabIndex = 14;
            this.PMonPwrLbl.Text = "=>";
            // 
            // PMonPwrUnits
            // 
            this.PMonPwrUnits.AutoSize = true;
            this.PMonPwrUnits.Location = new System.Drawing.Point(300, 45);
            this.PMonPwrUnits.Margin = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.PMonPwrUnits.Name = "PMonPwrUnits";
            this.PMonPwrUnits.Size = new System.Drawing.Size(26, 13);
            this.PMonPwrUnits.TabIndex = 13;
            this.PMonPwrUnits.Text = "mW";
            // 
            // PMonPwrTxt
            // 
            this.PMonPwrTxt.Location = new System.Drawing.Point(232, 42);
            this.PMonPwrTxt.Name = "PMonPwrTxt";
            this.PMonPwrTxt.ReadOnly = true;
            this.PMonPwrTxt.Size = new System.Drawing.Size(65, 20);
            this.PMonPwrTxt.TabIndex = 12;
            this.PMonPwrTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // PMonUnits
            // 
            this.PMonUnits.AutoSize = true;
            this.PMonUnits.Location = new System.Drawing.Point(187, 45);
            this.PMonUnits.Margin = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.PMonUnits.Name = "PMonUnits";
            this.PMonUnits.Size = new System.Drawing.Size(20, 13);
            this.PMonUnits.TabIndex = 5;
            this.PMonUnits.Text = "µA";
            // 
            // IMonUnits
            // 
            this.IMonUnits.AutoSize = true;
            this.IMonUnits.Location = new System.Drawing.Point(187, 19);
            this.IMonUnits.Margin = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.IMonUnits.Name = "IMonUnits";
            this.IMonUnits.Size = new System.Drawing.Size(22, 13);
            this.IMonUnits.TabIndex = 4;
            this.IMonUnits.Text = "mA";
            // 
            // PMonLbl
            // 
            this.PMonLbl.AutoSize = true;
            this.PMonLbl.Location = new System.Drawing.Point(6, 45);
            this.PMonLbl.Name = "PMonLbl";
            this.PMonLbl.Size = new System.Drawing.Size(102, 13);
            this.PMonLbl.TabIndex = 3;
            this.PMonLbl.Text = "Photodiode Monitor:";
            // 
            // IMonLbl
            // 
            this.IMonLbl.AutoSize = true;
            this.IMonLbl.Location = new System.Drawing.Point(6, 19);
            this.IMonLbl.Name = "IMonLbl";
            this.IMonLbl.Size = new System.Drawing.Size(104, 13);
            this.IMonLbl.TabIndex = 2;
            this.IMonLbl.Text = "Laser Diode Current:";
            // 
            // PMonTxt
            // 
            this.PMonTxt.Location = new System.Drawing.Point(119, 42);
            this.PMonTxt.Name = "PMonTxt";
            this.PMonTxt.ReadOnly = true;
            this.PMonTxt.Size = new System.Drawing.Size(65, 20);
            this.PMonTxt.TabIndex = 1;
            this.PMonTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // IMonTxt
            // 
            this.IMonTxt.Location = new System.Drawing.Point(119, 16);
            this.IMonTxt.Name = "IMonTxt";
            this.IMonTxt.ReadOnly = true;
            this.IMonTxt.Size = new System.Drawing.Size(65, 20);
            this.IMonTxt.TabIndex = 0;
            this.IMonTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // ControlGrp
            // 
            this.ControlGrp.Controls.Add(this.EnableChk);
            this.ControlGrp.Controls.Add(this.SetPwrUnits);
            this.ControlGrp.Controls.Add(this.SetMaxLbl);
            this.ControlGrp.Controls.Add(this.SetPwrLbl);
            this.ControlGrp.Controls.Add(this.SetMinLbl);
            this.ControlGrp.Controls.Add(this.SetUnits);
            this.ControlGrp.Controls.Add(this.SetBar);
            this.ControlGrp.Controls.Add(this.SetPwrTxt);
            this.ControlGrp.Controls.Add(this.SetLbl);
            this.ControlGrp.Controls.Add(this.SetTxt);
            this.ControlGrp.Controls.Add(this.BehaviorGrp);
            this.ControlGrp.Location = new System.Drawing.Point(0, 156);
            this.ControlGrp.Name = "ControlGrp";
            this.ControlGrp.Size = new System.Drawing.Size(507, 95);
            this.ControlGrp.TabIndex = 8;
            this.ControlGrp.TabStop = false;
            this.ControlGrp.Text = "Laser Control";
            // 
            // SetTxt
            // 
            this.SetTxt.Location = new System.Drawing.Point(59, 19);
            this.SetTxt.Name = "SetTxt";
            this.SetTxt.Size = new System.Drawing.Size(65, 20);
            this.SetTxt.TabIndex = 7;
            this.SetTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.SetTxt.KeyDown += new System.Windows.Forms.KeyEventHandler(this.SetTxt_KeyDown);
            this.SetTxt.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.SetTxt_KeyPress);
            this.SetTxt.Leave += new System.EventHandler(this.SetTxt_Leave);
            // 
            // BehaviorGrp
            // 
            this.BehaviorGrp.Controls.Add(this.InterlockLbl);
            this.BehaviorGrp.Controls.Add(this.InterlockYesRad);
            this.BehaviorGrp.Controls.Add(this.InterlockNoRad);
            this.BehaviorGrp.Location = new System.Drawing.Point(311, 19);
            this.BehaviorGrp.Name = "BehaviorGrp";
            this.BehaviorGrp.Size = new System.Drawing.Size(189, 70);
            this.BehaviorGrp.TabIndex = 5;
            this.BehaviorGrp.TabStop = false;
            this.BehaviorGrp.Text = "Temp Limit Behavior";
            // 
            // InterlockLbl
            // 
            this.InterlockLbl.Location = new System.Drawing.Point(6, 21);
            this.InterlockLbl.Name = "InterlockLbl";
            this.InterlockLbl.Size = new System.Drawing.Size(128, 43);
            this.InterlockLbl.TabIndex = 12;
            this.InterlockLbl.Text = "If temperature control limits are exceeded, shut down laser diode current:";
            // 
            // LDTC1020LDCtl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.HardwareSettingsGrp);
            this.Controls.Add(this.MonitorsGrp);
            this.Controls.Add(this.ControlGrp);
            this.Name = "LDTC1020LDCtl";
            this.Size = new System.Drawing.Size(507, 328);
            this.Load += new System.EventHandler(this.LDTC1020LDCtl_Load);
            this.HardwareSettingsGrp.ResumeLayout(false);
            this.HardwareSettingsGrp.PerformLayout();
            this.OptionalInputGrp.ResumeLayout(false);
            this.OptionalInputGrp.PerformLayout();
            this.PDRangeGrp.ResumeLayout(false);
            this.PDRangeGrp.PerformLayout();
            this.FBModeGrp.ResumeLayout(false);
            this.FBModeGrp.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SetBar)).EndInit();
            this.MonitorsGrp.ResumeLayout(false);
            this.MonitorsGrp.PerformLayout();
            this.ControlGrp.ResumeLayout(false);
            this.ControlGrp.PerformLayout();
            this.BehaviorGrp.ResumeLayout(false);
            this.BehaviorGrp.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.RadioButton InterlockYesRad;
        private System.Windows.Forms.GroupBox HardwareSettingsGrp;
        private System.Windows.Forms.CheckBox PowerChk;
        private System.Windows.Forms.Label TrimpotPwrLbl;
        private System.Windows.Forms.Label TrimpotPwrUnits;
        private System.Windows.Forms.TextBox TrimpotPwrTxt;
        private System.Windows.Forms.Label SetTrimpotUnits;
        private System.Windows.Forms.Label SetTrimpotLbl;
        private System.Windows.Forms.Label PDXferUnits;
        private System.Windows.Forms.TextBox PDXferTxt;
        private System.Windows.Forms.Label PDXferLbl;
        private System.Windows.Forms.TextBox SetTrimpotTxt;
        private System.Windows.Forms.GroupBox PDRangeGrp;
        private System.Windows.Forms.RadioButton PDRngLowRad;
        private System.Windows.Forms.RadioButton PDRngHighRad;
        private System.Windows.Forms.GroupBox FBModeGrp;
        private System.Windows.Forms.RadioButton CPRad;
        private System.Windows.Forms.RadioButton CCRad;
        private System.Windows.Forms.CheckBox EnableChk;
        private System.Windows.Forms.Label SetPwrUnits;
        private System.Windows.Forms.Label SetMaxLbl;
        private System.Windows.Forms.Label SetPwrLbl;
        private System.Windows.Forms.Label SetMinLbl;
        private System.Windows.Forms.Label SetUnits;
        private System.Windows.Forms.TrackBar SetBar;
        private System.Windows.Forms.TextBox SetPwrTxt;
        private System.Windows.Forms.RadioButton InterlockNoRad;
        private System.Windows.Forms.Label SetLbl;
        private System.Windows.Forms.GroupBox MonitorsGrp;
        private System.Windows.Forms.Label PMonPwrLbl;
        private System.Windows.Forms.Label PMonPwrUnits;
        private System.Windows.Forms.TextBox PMonPwrTxt;
        private System.Windows.Forms.Label PMonUnits;
        private System.Windows.Forms.Label IMonUnits;
        private System.Windows.Forms.Label PMonLbl;
        private System.Windows.Forms.Label IMonLbl;
        private System.Windows.Forms.TextBox PMonTxt;
        private System.Windows.Forms.TextBox IMonTxt;
        private System.Windows.Forms.GroupBox ControlGrp;
        private System.Windows.Forms.TextBox SetTxt;
        private System.Windows.Forms.GroupBox BehaviorGrp;
        private System.Windows.Forms.Label InterlockLbl;
        private System.Windows.Forms.GroupBox OptionalInputGrp;
        private System.Windows.Forms.CheckBox OptionEnableChk;

    }
}
