namespace Fenlerio.UsbKit
{
    partial class SensorEditor
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SensorEditor));
            this.SensorTabs = new System.Windows.Forms.TabControl();
            this.ThermistorTab = new System.Windows.Forms.TabPage();
            this.ThermDesc = new System.Windows.Forms.Label();
            this.ThermSHHGrp = new System.Windows.Forms.GroupBox();
            this.ThermConvGrp = new System.Windows.Forms.GroupBox();
            this.ThermConvBtn = new System.Windows.Forms.Button();
            this.ThermConvInTxt = new System.Windows.Forms.TextBox();
            this.ThermCopyLbl = new System.Windows.Forms.Label();
            this.ThermTempUnitsRad = new System.Windows.Forms.RadioButton();
            this.ThermPair3Btn = new System.Windows.Forms.Button();
            this.ThermConvUnitsLbl = new System.Windows.Forms.Label();
            this.ThermPair2Btn = new System.Windows.Forms.Button();
            this.ThermConvOutTxt = new System.Windows.Forms.TextBox();
            this.ThermPair1Btn = new System.Windows.Forms.Button();
            this.ThermResUnitsRad = new System.Windows.Forms.RadioButton();
            this.ThermConvLbl = new System.Windows.Forms.Label();
            this.ThermShhCLbl = new System.Windows.Forms.Label();
            this.ThermShhBLbl = new System.Windows.Forms.Label();
            this.ThermShhALbl = new System.Windows.Forms.Label();
            this.ThermShhCTxt = new System.Windows.Forms.TextBox();
            this.ThermShhBTxt = new System.Windows.Forms.TextBox();
            this.ThermShhATxt = new System.Windows.Forms.TextBox();
            this.ThermRTGrp = new System.Windows.Forms.GroupBox();
            this.ThermBiasLbl = new System.Windows.Forms.Label();
            this.ThermBiasUnits = new System.Windows.Forms.Label();
            this.ThermBiasTxt = new System.Windows.Forms.TextBox();
            this.ThermRRowLbl = new System.Windows.Forms.Label();
            this.ThermTRowLbl = new System.Windows.Forms.Label();
            this.ThermPair3Lbl = new System.Windows.Forms.Label();
            this.ThermPair2Lbl = new System.Windows.Forms.Label();
            this.ThermPair1Lbl = new System.Windows.Forms.Label();
            this.ThermR3 = new System.Windows.Forms.TextBox();
            this.ThermT3 = new System.Windows.Forms.TextBox();
            this.ThermR2 = new System.Windows.Forms.TextBox();
            this.ThermT2 = new System.Windows.Forms.TextBox();
            this.ThermR1 = new System.Windows.Forms.TextBox();
            this.ThermT1 = new System.Windows.Forms.TextBox();
            this.RtdTab = new System.Windows.Forms.TabPage();
            this.RtdDesc = new System.Windows.Forms.Label();
            this.RtdCalGrp = new System.Windows.Forms.GroupBox();
            this.RtdCalBeta2Lbl = new System.Windows.Forms.Label();
            this.RtdCalBeta1Lbl = new System.Windows.Forms.Label();
            this.RtdCal0CLbl = new System.Windows.Forms.Label();
            this.RtdCalBeta2Txt = new System.Windows.Forms.TextBox();
            this.RtdCalBeta1Txt = new System.Windows.Forms.TextBox();
            this.RtdCal0CTxt = new System.Windows.Forms.TextBox();
            this.RtdRTPairGrp = new System.Windows.Forms.GroupBox();
            this.RtdBiasLbl = new System.Windows.Forms.Label();
            this.RtdBiasUnits = new System.Windows.Forms.Label();
            this.RtdBiasTxt = new System.Windows.Forms.TextBox();
            this.RtdRRowLbl = new System.Windows.Forms.Label();
            this.RtdTRowLbl = new System.Windows.Forms.Label();
            this.RtdPair3Lbl = new System.Windows.Forms.Label();
            this.RtdPair2Lbl = new System.Windows.Forms.Label();
            this.Rtd0CPairLbl = new System.Windows.Forms.Label();
            this.RtdR3Txt = new System.Windows.Forms.TextBox();
            this.RtdT3Txt = new System.Windows.Forms.TextBox();
            this.RtdR2Txt = new System.Windows.Forms.TextBox();
            this.RtdT2Txt = new System.Windows.Forms.TextBox();
            this.RtdR1Txt = new System.Windows.Forms.TextBox();
            this.LinearTab = new System.Windows.Forms.TabPage();
            this.LinearDesc = new System.Windows.Forms.Label();
            this.LinearCalGrp = new System.Windows.Forms.GroupBox();
            this.LinearCalOffsetLbl = new System.Windows.Forms.Label();
            this.LinearCalSlopeLbl = new System.Windows.Forms.Label();
            this.LinearCalOffsetTxt = new System.Windows.Forms.TextBox();
            this.LinearCalSlopeTxt = new System.Windows.Forms.TextBox();
            this.LinearRTPairGrp = new System.Windows.Forms.GroupBox();
            this.LinearVRowLbl = new System.Windows.Forms.Label();
            this.LinearTRowLbl = new System.Windows.Forms.Label();
            this.LinearPair2Lbl = new System.Windows.Forms.Label();
            this.LinearPair1Lbl = new System.Windows.Forms.Label();
            this.LinearV2Txt = new System.Windows.Forms.TextBox();
            this.LinearT2Txt = new System.Windows.Forms.TextBox();
            this.LinearV1Txt = new System.Windows.Forms.TextBox();
            this.LinearT1Txt = new System.Windows.Forms.TextBox();
            this.CancelBtn = new System.Windows.Forms.Button();
            this.OkBtn = new System.Windows.Forms.Button();
            this.DescTxt = new System.Windows.Forms.TextBox();
            this.NameTxt = new System.Windows.Forms.TextBox();
            this.DescLbl = new System.Windows.Forms.Label();
            this.NameLbl = new System.Windows.Forms.Label();
            this.SensorTabs.SuspendLayout();
            this.ThermistorTab.SuspendLayout();
            this.ThermSHHGrp.SuspendLayout();
            this.ThermConvGrp.SuspendLayout();
            this.ThermRTGrp.SuspendLayout();
            this.RtdTab.SuspendLayout();
            this.RtdCalGrp.SuspendLayout();
            this.RtdRTPairGrp.SuspendLayout();
            this.LinearTab.SuspendLayout();
            this.LinearCalGrp.SuspendLayout();
            this.LinearRTPairGrp.SuspendLayout();
            this.SuspendLayout();
            // 
            // SensorTabs
            // 
            this.SensorTabs.Controls.Add(this.ThermistorTab);
            this.SensorTabs.Controls.Add(this.RtdTab);
            this.SensorTabs.Controls.Add(this.LinearTab);
            this.SensorTabs.Location = new System.Drawing.Point(12, 12);
            this.SensorTabs.Name = "SensorTabs";
            this.SensorTabs.SelectedIndex = 0;
            this.SensorTabs.Size = new System.Drawing.Size(545, 336);
            this.SensorTabs.TabIndex = 3;
            this.SensorTabs.SelectedIndexChanged += new System.EventHandler(this.SensorTabs_SelectedIndexChanged);
            // 
            // ThermistorTab
            // 
            this.ThermistorTab.Controls.Add(this.ThermDesc);
            this.ThermistorTab.Controls.Add(this.ThermSHHGrp);
            this.ThermistorTab.Controls.Add(this.ThermRTGrp);
            this.ThermistorTab.Location = new System.Drawing.Point(4, 22);
            this.ThermistorTab.Name = "ThermistorTab";
            this.ThermistorTab.Padding = new System.Windows.Forms.Padding(3);
            this.ThermistorTab.Size = new System.Drawing.Size(537, 310);
            this.ThermistorTab.TabIndex = 0;
            this.ThermistorTab.Text = "Thermistor";
            this.ThermistorTab.UseVisualStyleBackColor = true;
            // 
            // ThermDesc
            // 
            this.ThermDesc.Location = new System.Drawing.Point(6, 5);
            this.ThermDesc.Name = "ThermDesc";
            this.ThermDesc.Size = new System.Drawing.Size(525, 44);
            this.ThermDesc.TabIndex = 4;
            this.ThermDesc.Text = resources.GetString("ThermDesc.Text");
            // 
            // ThermSHHGrp
            // 
            this.ThermSHHGrp.Controls.Add(this.ThermConvGrp);
            this.ThermSHHGrp.Controls.Add(this.ThermShhCLbl);
            this.ThermSHHGrp.Controls.Add(this.ThermShhBLbl);
            this.ThermSHHGrp.Controls.Add(this.ThermShhALbl);
            this.ThermSHHGrp.Controls.Add(this.ThermShhCTxt);
            this.ThermSHHGrp.Controls.Add(this.ThermShhBTxt);
            this.ThermSHHGrp.Controls.Add(this.ThermShhATxt);
            this.ThermSHHGrp.Location = new System.Drawing.Point(6, 148);
            this.ThermSHHGrp.Name = "ThermSHHGrp";
            this.ThermSHHGrp.Size = new System.Drawing.Size(525, 156);
            this.ThermSHHGrp.TabIndex = 3;
            this.ThermSHHGrp.TabStop = false;
            this.ThermSHHGrp.Text = "Steinhart-Hart Calibration Parameters";
            // 
            // ThermConvGrp
            // 
            this.ThermConvGrp.Controls.Add(this.ThermConvBtn);
            this.ThermConvGrp.Controls.Add(this.ThermConvInTxt);
            this.ThermConvGrp.Controls.Add(this.ThermCopyLbl);
            this.ThermConvGrp.Controls.Add(this.ThermTempUnitsRad);
            this.ThermConvGrp.Controls.Add(this.ThermPair3Btn);
            this.ThermConvGrp.Controls.Add(this.ThermConvUnitsLbl);
            this.ThermConvGrp.Controls.Add(this.ThermPair2Btn);
            this.ThermConvGrp.Controls.Add(this.ThermConvOutTxt);
            this.ThermConvGrp.Controls.Add(this.ThermPair1Btn);
            this.ThermConvGrp.Controls.Add(this.ThermResUnitsRad);
            this.ThermConvGrp.Controls.Add(this.ThermConvLbl);
            this.ThermConvGrp.Location = new System.Drawing.Point(166, 19);
            this.ThermConvGrp.Name = "ThermConvGrp";
            this.ThermConvGrp.Size = new System.Drawing.Size(353, 131);
            this.ThermConvGrp.TabIndex = 28;
            this.ThermConvGrp.TabStop = false;
            this.ThermConvGrp.Text = "Conversion";
            // 
            // ThermConvBtn
            // 
            this.ThermConvBtn.Location = new System.Drawing.Point(112, 45);
            this.ThermConvBtn.Name = "ThermConvBtn";
            this.ThermConvBtn.Size = new System.Drawing.Size(75, 25);
            this.ThermConvBtn.TabIndex = 3;
            this.ThermConvBtn.Text = "Convert";
            this.ThermConvBtn.UseVisualStyleBackColor = true;
            this.ThermConvBtn.Click += new System.EventHandler(this.ThermConvBtn_Click);
            // 
            // ThermConvInTxt
            // 
            this.ThermConvInTxt.Location = new System.Drawing.Point(6, 19);
            this.ThermConvInTxt.Name = "ThermConvInTxt";
            this.ThermConvInTxt.Size = new System.Drawing.Size(75, 20);
            this.ThermConvInTxt.TabIndex = 2;
            this.ThermConvInTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // ThermCopyLbl
            // 
            this.ThermCopyLbl.AutoSize = true;
            this.ThermCopyLbl.Location = new System.Drawing.Point(264, 22);
            this.ThermCopyLbl.Name = "ThermCopyLbl";
            this.ThermCopyLbl.Size = new System.Drawing.Size(43, 13);
            this.ThermCopyLbl.TabIndex = 27;
            this.ThermCopyLbl.Text = "Use as:";
            // 
            // ThermTempUnitsRad
            // 
            this.ThermTempUnitsRad.AutoSize = true;
            this.ThermTempUnitsRad.Location = new System.Drawing.Point(6, 44);
            this.ThermTempUnitsRad.Name = "ThermTempUnitsRad";
            this.ThermTempUnitsRad.Size = new System.Drawing.Size(85, 17);
            this.ThermTempUnitsRad.TabIndex = 0;
            this.ThermTempUnitsRad.TabStop = true;
            this.ThermTempUnitsRad.Text = "&Temperature";
            this.ThermTempUnitsRad.UseVisualStyleBackColor = true;
            this.ThermTempUnitsRad.CheckedChanged += new System.EventHandler(this.ThermTempUnitsRad_CheckedChanged);
            // 
            // ThermPair3Btn
            // 
            this.ThermPair3Btn.Location = new System.Drawing.Point(267, 100);
            this.ThermPair3Btn.Name = "ThermPair3Btn";
            this.ThermPair3Btn.Size = new System.Drawing.Size(80, 25);
            this.ThermPair3Btn.TabIndex = 6;
            this.ThermPair3Btn.Text = "Pair &3";
            this.ThermPair3Btn.UseVisualStyleBackColor = true;
            this.ThermPair3Btn.Click += new System.EventHandler(this.ThermPair3Btn_Click);
            // 
            // ThermConvUnitsLbl
            // 
            this.ThermConvUnitsLbl.AutoSize = true;
            this.ThermConvUnitsLbl.Location = new System.Drawing.Point(193, 22);
            this.ThermConvUnitsLbl.Name = "ThermConvUnitsLbl";
            this.ThermConvUnitsLbl.Size = new System.Drawing.Size(32, 13);
            this.ThermConvUnitsLbl.TabIndex = 26;
            this.ThermConvUnitsLbl.Text = "°C/Ω";
            // 
            // ThermPair2Btn
            // 
            this.ThermPair2Btn.Location = new System.Drawing.Point(267, 69);
            this.ThermPair2Btn.Name = "ThermPair2Btn";
            this.ThermPair2Btn.Size = new System.Drawing.Size(80, 25);
            this.ThermPair2Btn.TabIndex = 5;
            this.ThermPair2Btn.Text = "Pair &2";
            this.ThermPair2Btn.UseVisualStyleBackColor = true;
            this.ThermPair2Btn.Click += new System.EventHandler(this.ThermPair2Btn_Click);
            // 
            // ThermConvOutTxt
            // 
            this.ThermConvOutTxt.Location = new System.Drawing.Point(112, 19);
            this.ThermConvOutTxt.Name = "ThermConvOutTxt";
            this.ThermConvOutTxt.ReadOnly = true;
            this.ThermConvOutTxt.Size = new System.Drawing.Size(75, 20);
            this.ThermConvOutTxt.TabIndex = 23;
            this.ThermConvOutTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // ThermPair1Btn
            // 
            this.ThermPair1Btn.Location = new System.Drawing.Point(267, 38);
            this.ThermPair1Btn.Name = "ThermPair1Btn";
            this.ThermPair1Btn.Size = new System.Drawing.Size(80, 25);
            this.ThermPair1Btn.TabIndex = 4;
            this.ThermPair1Btn.Text = "Pair &1";
            this.ThermPair1Btn.UseVisualStyleBackColor = true;
            this.ThermPair1Btn.Click += new System.EventHandler(this.ThermPair1Btn_Click);
            // 
            // ThermResUnitsRad
            // 
            this.ThermResUnitsRad.AutoSize = true;
            this.ThermResUnitsRad.Location = new System.Drawing.Point(6, 72);
            this.ThermResUnitsRad.Name = "ThermResUnitsRad";
            this.ThermResUnitsRad.Size = new System.Drawing.Size(78, 17);
            this.ThermResUnitsRad.TabIndex = 1;
            this.ThermResUnitsRad.TabStop = true;
            this.ThermResUnitsRad.Text = "&Resistance";
            this.ThermResUnitsRad.UseVisualStyleBackColor = true;
            this.ThermResUnitsRad.CheckedChanged += new System.EventHandler(this.ThermResUnitsRad_CheckedChanged);
            // 
            // ThermConvLbl
            // 
            this.ThermConvLbl.AutoSize = true;
            this.ThermConvLbl.Location = new System.Drawing.Point(87, 22);
            this.ThermConvLbl.Name = "ThermConvLbl";
            this.ThermConvLbl.Size = new System.Drawing.Size(19, 13);
            this.ThermConvLbl.TabIndex = 24;
            this.ThermConvLbl.Text = "=>";
            // 
            // ThermShhCLbl
            // 
            this.ThermShhCLbl.AutoSize = true;
            this.ThermShhCLbl.Location = new System.Drawing.Point(9, 93);
            this.ThermShhCLbl.Name = "ThermShhCLbl";
            this.ThermShhCLbl.Size = new System.Drawing.Size(70, 13);
            this.ThermShhCLbl.TabIndex = 17;
            this.ThermShhCLbl.Text = "Coefficient C:";
            // 
            // ThermShhBLbl
            // 
            this.ThermShhBLbl.AutoSize = true;
            this.ThermShhBLbl.Location = new System.Drawing.Point(9, 67);
            this.ThermShhBLbl.Name = "ThermShhBLbl";
            this.ThermShhBLbl.Size = new System.Drawing.Size(70, 13);
            this.ThermShhBLbl.TabIndex = 16;
            this.ThermShhBLbl.Text = "Coefficient B:";
            // 
            // ThermShhALbl
            // 
            this.ThermShhALbl.AutoSize = true;
            this.ThermShhALbl.Location = new System.Drawing.Point(9, 41);
            this.ThermShhALbl.Name = "ThermShhALbl";
            this.ThermShhALbl.Size = new System.Drawing.Size(70, 13);
            this.ThermShhALbl.TabIndex = 15;
            this.ThermShhALbl.Text = "Coefficient A:";
            // 
            // ThermShhCTxt
            // 
            this.ThermShhCTxt.Location = new System.Drawing.Point(85, 90);
            this.ThermShhCTxt.Name = "ThermShhCTxt";
            this.ThermShhCTxt.Size = new System.Drawing.Size(75, 20);
            this.ThermShhCTxt.TabIndex = 2;
            this.ThermShhCTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ThermShhCTxt.Leave += new System.EventHandler(this.ThermShhCTxt_Leave);
            // 
            // ThermShhBTxt
            // 
            this.ThermShhBTxt.Location = new System.Drawing.Point(85, 64);
            this.ThermShhBTxt.Name = "ThermShhBTxt";
            this.ThermShhBTxt.Size = new System.Drawing.Size(75, 20);
            this.ThermShhBTxt.TabIndex = 1;
            this.ThermShhBTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ThermShhBTxt.Leave += new System.EventHandler(this.ThermShhBTxt_Leave);
            // 
            // ThermShhATxt
            // 
            this.ThermShhATxt.Location = new System.Drawing.Point(85, 38);
            this.ThermShhATxt.Name = "ThermShhATxt";
            this.ThermShhATxt.Size = new System.Drawing.Size(75, 20);
            this.ThermShhATxt.TabIndex = 0;
            this.ThermShhATxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ThermShhATxt.Leave += new System.EventHandler(this.ThermShhATxt_Leave);
            // 
            // ThermRTGrp
            // 
            this.ThermRTGrp.Controls.Add(this.ThermBiasLbl);
            this.ThermRTGrp.Controls.Add(this.ThermBiasUnits);
            this.ThermRTGrp.Controls.Add(this.ThermBiasTxt);
            this.ThermRTGrp.Controls.Add(this.ThermRRowLbl);
            this.ThermRTGrp.Controls.Add(this.ThermTRowLbl);
            this.ThermRTGrp.Controls.Add(this.ThermPair3Lbl);
            this.ThermRTGrp.Controls.Add(this.ThermPair2Lbl);
            this.ThermRTGrp.Controls.Add(this.ThermPair1Lbl);
            this.ThermRTGrp.Controls.Add(this.ThermR3);
            this.ThermRTGrp.Controls.Add(this.ThermT3);
            this.ThermRTGrp.Controls.Add(this.ThermR2);
            this.ThermRTGrp.Controls.Add(this.ThermT2);
            this.ThermRTGrp.Controls.Add(this.ThermR1);
            this.ThermRTGrp.Controls.Add(this.ThermT1);
            this.ThermRTGrp.Location = new System.Drawing.Point(6, 52);
            this.ThermRTGrp.Name = "ThermRTGrp";
            this.ThermRTGrp.Size = new System.Drawing.Size(525, 90);
            this.ThermRTGrp.TabIndex = 2;
            this.ThermRTGrp.TabStop = false;
            this.ThermRTGrp.Text = "Calibration Pairs";
            // 
            // ThermBiasLbl
            // 
            this.ThermBiasLbl.AutoSize = true;
            this.ThermBiasLbl.Location = new System.Drawing.Point(343, 35);
            this.ThermBiasLbl.Name = "ThermBiasLbl";
            this.ThermBiasLbl.Size = new System.Drawing.Size(67, 13);
            this.ThermBiasLbl.TabIndex = 32;
            this.ThermBiasLbl.Text = "Bias Current:";
            // 
            // ThermBiasUnits
            // 
            this.ThermBiasUnits.AutoSize = true;
            this.ThermBiasUnits.Location = new System.Drawing.Point(497, 35);
            this.ThermBiasUnits.Name = "ThermBiasUnits";
            this.ThermBiasUnits.Size = new System.Drawing.Size(20, 13);
            this.ThermBiasUnits.TabIndex = 31;
            this.ThermBiasUnits.Text = "µA";
            // 
            // ThermBiasTxt
            // 
            this.ThermBiasTxt.Location = new System.Drawing.Point(416, 32);
            this.ThermBiasTxt.Name = "ThermBiasTxt";
            this.ThermBiasTxt.Size = new System.Drawing.Size(75, 20);
            this.ThermBiasTxt.TabIndex = 6;
            this.ThermBiasTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ThermBiasTxt.Leave += new System.EventHandler(this.ThermBiasTxt_Leave);
            // 
            // ThermRRowLbl
            // 
            this.ThermRRowLbl.AutoSize = true;
            this.ThermRRowLbl.Location = new System.Drawing.Point(16, 61);
            this.ThermRRowLbl.Name = "ThermRRowLbl";
            this.ThermRRowLbl.Size = new System.Drawing.Size(63, 13);
            this.ThermRRowLbl.TabIndex = 21;
            this.ThermRRowLbl.Text = "Resistance:";
            // 
            // ThermTRowLbl
            // 
            this.ThermTRowLbl.AutoSize = true;
            this.ThermTRowLbl.Location = new System.Drawing.Point(9, 35);
            this.ThermTRowLbl.Name = "ThermTRowLbl";
            this.ThermTRowLbl.Size = new System.Drawing.Size(70, 13);
            this.ThermTRowLbl.TabIndex = 20;
            this.ThermTRowLbl.Text = "Temperature:";
            // 
            // ThermPair3Lbl
            // 
            this.ThermPair3Lbl.AutoSize = true;
            this.ThermPair3Lbl.Location = new System.Drawing.Point(288, 16);
            this.ThermPair3Lbl.Name = "ThermPair3Lbl";
            this.ThermPair3Lbl.Size = new System.Drawing.Size(34, 13);
            this.ThermPair3Lbl.TabIndex = 19;
            this.ThermPair3Lbl.Text = "Pair 3";
            // 
            // ThermPair2Lbl
            // 
            this.ThermPair2Lbl.AutoSize = true;
            this.ThermPair2Lbl.Location = new System.Drawing.Point(207, 16);
            this.ThermPair2Lbl.Name = "ThermPair2Lbl";
            this.ThermPair2Lbl.Size = new System.Drawing.Size(34, 13);
            this.ThermPair2Lbl.TabIndex = 18;
            this.ThermPair2Lbl.Text = "Pair 2";
            // 
            // ThermPair1Lbl
            // 
            this.ThermPair1Lbl.AutoSize = true;
            this.ThermPair1Lbl.Location = new System.Drawing.Point(126, 16);
            this.ThermPair1Lbl.Name = "ThermPair1Lbl";
            this.ThermPair1Lbl.Size = new System.Drawing.Size(34, 13);
            this.ThermPair1Lbl.TabIndex = 17;
            this.ThermPair1Lbl.Text = "Pair 1";
            // 
            // ThermR3
            // 
            this.ThermR3.Location = new System.Drawing.Point(247, 58);
            this.ThermR3.Name = "ThermR3";
            this.ThermR3.Size = new System.Drawing.Size(75, 20);
            this.ThermR3.TabIndex = 5;
            this.ThermR3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ThermR3.Leave += new System.EventHandler(this.ThermR3_Leave);
            // 
            // ThermT3
            // 
            this.ThermT3.Location = new System.Drawing.Point(247, 32);
            this.ThermT3.Name = "ThermT3";
            this.ThermT3.Size = new System.Drawing.Size(75, 20);
            this.ThermT3.TabIndex = 4;
            this.ThermT3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ThermT3.Leave += new System.EventHandler(this.ThermT3_Leave);
            // 
            // ThermR2
            // 
            this.ThermR2.Location = new System.Drawing.Point(166, 58);
            this.ThermR2.Name = "ThermR2";
            this.ThermR2.Size = new System.Drawing.Size(75, 20);
            this.ThermR2.TabIndex = 3;
            this.ThermR2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ThermR2.Leave += new System.EventHandler(this.ThermR2_Leave);
            // 
            // ThermT2
            // 
            this.ThermT2.Location = new System.Drawing.Point(166, 32);
            this.ThermT2.Name = "ThermT2";
            this.ThermT2.Size = new System.Drawing.Size(75, 20);
            this.ThermT2.TabIndex = 2;
            this.ThermT2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ThermT2.Leave += new System.EventHandler(this.ThermT2_Leave);
            // 
            // ThermR1
            // 
            this.ThermR1.Location = new System.Drawing.Point(85, 58);
            this.ThermR1.Name = "ThermR1";
            this.ThermR1.Size = new System.Drawing.Size(75, 20);
            this.ThermR1.TabIndex = 1;
            this.ThermR1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ThermR1.Leave += new System.EventHandler(this.ThermR1_Leave);
            // 
            // ThermT1
            // 
            this.ThermT1.Location = new System.Drawing.Point(85, 32);
            this.ThermT1.Name = "ThermT1";
            this.ThermT1.Size = new System.Drawing.Size(75, 20);
            this.ThermT1.TabIndex = 0;
            this.ThermT1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ThermT1.Leave += new System.EventHandler(this.ThermT1_Leave);
            // 
            // RtdTab
            // 
            this.RtdTab.Controls.Add(this.RtdDesc);
            this.RtdTab.Controls.Add(this.RtdCalGrp);
            this.RtdTab.Controls.Add(this.RtdRTPairGrp);
            this.RtdTab.Location = new System.Drawing.Point(4, 22);
            this.RtdTab.Name = "RtdTab";
            this.RtdTab.Padding = new System.Windows.Forms.Padding(3);
            this.RtdTab.Size = new System.Drawing.Size(537, 310);
            this.RtdTab.TabIndex = 1;
            this.RtdTab.Text = "RTD";
            this.RtdTab.UseVisualStyleBackColor = true;
            // 
            // RtdDesc
            // 
            this.RtdDesc.Location = new System.Drawing.Point(6, 5);
            this.RtdDesc.Name = "RtdDesc";
            this.RtdDesc.Size = new System.Drawing.Size(525, 44);
            this.RtdDesc.TabIndex = 8;
            this.RtdDesc.Text = resources.GetString("RtdDesc.Text");
            // 
            // RtdCalGrp
            // 
            this.RtdCalGrp.Controls.Add(this.RtdCalBeta2Lbl);
            this.RtdCalGrp.Controls.Add(this.RtdCalBeta1Lbl);
            this.RtdCalGrp.Controls.Add(this.RtdCal0CLbl);
            this.RtdCalGrp.Controls.Add(this.RtdCalBeta2Txt);
            this.RtdCalGrp.Controls.Add(this.RtdCalBeta1Txt);
            this.RtdCalGrp.Controls.Add(this.RtdCal0CTxt);
            this.RtdCalGrp.Location = new System.Drawing.Point(6, 148);
            this.RtdCalGrp.Name = "RtdCalGrp";
            this.RtdCalGrp.Size = new System.Drawing.Size(525, 156);
            this.RtdCalGrp.TabIndex = 7;
            this.RtdCalGrp.TabStop = false;
            this.RtdCalGrp.Text = "Callendar-Van Dusen Calibration Parameters";
            // 
            // RtdCalBeta2Lbl
            // 
            this.RtdCalBeta2Lbl.AutoSize = true;
            this.RtdCalBeta2Lbl.Location = new System.Drawing.Point(38, 93);
            this.RtdCalBeta2Lbl.Name = "RtdCalBeta2Lbl";
            this.RtdCalBeta2Lbl.Size = new System.Drawing.Size(41, 13);
            this.RtdCalBeta2Lbl.TabIndex = 17;
            this.RtdCalBeta2Lbl.Text = "Beta 2:";
            // 
            // RtdCalBeta1Lbl
            // 
            this.RtdCalBeta1Lbl.AutoSize = true;
            this.RtdCalBeta1Lbl.Location = new System.Drawing.Point(38, 67);
            this.RtdCalBeta1Lbl.Name = "RtdCalBeta1Lbl";
            this.RtdCalBeta1Lbl.Size = new System.Drawing.Size(41, 13);
            this.RtdCalBeta1Lbl.TabIndex = 16;
            this.RtdCalBeta1Lbl.Text = "Beta 1:";
            // 
            // RtdCal0CLbl
            // 
            this.RtdCal0CLbl.AutoSize = true;
            this.RtdCal0CLbl.Location = new System.Drawing.Point(32, 41);
            this.RtdCal0CLbl.Name = "RtdCal0CLbl";
            this.RtdCal0CLbl.Size = new System.Drawing.Size(47, 13);
            this.RtdCal0CLbl.TabIndex = 15;
            this.RtdCal0CLbl.Text = "R at 0°C";
            // 
            // RtdCalBeta2Txt
            // 
            this.RtdCalBeta2Txt.Location = new System.Drawing.Point(85, 90);
            this.RtdCalBeta2Txt.Name = "RtdCalBeta2Txt";
            this.RtdCalBeta2Txt.Size = new System.Drawing.Size(75, 20);
            this.RtdCalBeta2Txt.TabIndex = 2;
            this.RtdCalBeta2Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.RtdCalBeta2Txt.Leave += new System.EventHandler(this.RtdCalBeta2Txt_Leave);
            // 
            // RtdCalBeta1Txt
            // 
            this.RtdCalBeta1Txt.Location = new System.Drawing.Point(85, 64);
            this.RtdCalBeta1Txt.Name = "RtdCalBeta1Txt";
            this.RtdCalBeta1Txt.Size = new System.Drawing.Size(75, 20);
            this.RtdCalBeta1Txt.TabIndex = 1;
            this.RtdCalBeta1Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.RtdCalBeta1Txt.Leave += new System.EventHandler(this.RtdCalBeta1Txt_Leave);
            // 
            // RtdCal0CTxt
            // 
            this.RtdCal0CTxt.Location = new System.Drawing.Point(85, 38);
            this.RtdCal0CTxt.Name = "RtdCal0CTxt";
            this.RtdCal0CTxt.Size = new System.Drawing.Size(75, 20);
            this.RtdCal0CTxt.TabIndex = 0;
            this.RtdCal0CTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.RtdCal0CTxt.Leave += new System.EventHandler(this.RtdCal0CTxt_Leave);
            // 
            // RtdRTPairGrp
            // 
            this.RtdRTPairGrp.Controls.Add(this.RtdBiasLbl);
            this.RtdRTPairGrp.Controls.Add(this.RtdBiasUnits);
            this.RtdRTPairGrp.Controls.Add(this.RtdBiasTxt);
            this.RtdRTPairGrp.Controls.Add(this.RtdRRowLbl);
            this.RtdRTPairGrp.Controls.Add(this.RtdTRowLbl);
            this.RtdRTPairGrp.Controls.Add(this.RtdPair3Lbl);
            this.RtdRTPairGrp.Controls.Add(this.RtdPair2Lbl);
            this.RtdRTPairGrp.Controls.Add(this.Rtd0CPairLbl);
            this.RtdRTPairGrp.Controls.Add(this.RtdR3Txt);
            this.RtdRTPairGrp.Controls.Add(this.RtdT3Txt);
            this.RtdRTPairGrp.Controls.Add(this.RtdR2Txt);
            this.RtdRTPairGrp.Controls.Add(this.RtdT2Txt);
            this.RtdRTPairGrp.Controls.Add(this.RtdR1Txt);
            this.RtdRTPairGrp.Location = new System.Drawing.Point(6, 52);
            this.RtdRTPairGrp.Name = "RtdRTPairGrp";
            this.RtdRTPairGrp.Size = new System.Drawing.Size(525, 90);
            this.RtdRTPairGrp.TabIndex = 6;
            this.RtdRTPairGrp.TabStop = false;
            this.RtdRTPairGrp.Text = "Calibration Pairs";
            // 
            // RtdBiasLbl
            // 
            this.RtdBiasLbl.AutoSize = true;
            this.RtdBiasLbl.Location = new System.Drawing.Point(343, 35);
            this.RtdBiasLbl.Name = "RtdBiasLbl";
            this.RtdBiasLbl.Size = new System.Drawing.Size(67, 13);
            this.RtdBiasLbl.TabIndex = 35;
            this.RtdBiasLbl.Text = "Bias Current:";
            // 
            // RtdBiasUnits
            // 
            this.RtdBiasUnits.AutoSize = true;
            this.RtdBiasUnits.Location = new System.Drawing.Point(497, 35);
            this.RtdBiasUnits.Name = "RtdBiasUnits";
            this.RtdBiasUnits.Size = new System.Drawing.Size(22, 13);
            this.RtdBiasUnits.TabIndex = 34;
            this.RtdBiasUnits.Text = "mA";
            // 
            // RtdBiasTxt
            // 
            this.RtdBiasTxt.Location = new System.Drawing.Point(416, 32);
            this.RtdBiasTxt.Name = "RtdBiasTxt";
            this.RtdBiasTxt.Size = new System.Drawing.Size(75, 20);
            this.RtdBiasTxt.TabIndex = 5;
            this.RtdBiasTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.RtdBiasTxt.Leave += new System.EventHandler(this.RtdBiasTxt_Leave);
            // 
            // RtdRRowLbl
            // 
            this.RtdRRowLbl.AutoSize = true;
            this.RtdRRowLbl.Location = new System.Drawing.Point(16, 61);
            this.RtdRRowLbl.Name = "RtdRRowLbl";
            this.RtdRRowLbl.Size = new System.Drawing.Size(63, 13);
            this.RtdRRowLbl.TabIndex = 21;
            this.RtdRRowLbl.Text = "Resistance:";
            // 
            // RtdTRowLbl
            // 
            this.RtdTRowLbl.AutoSize = true;
            this.RtdTRowLbl.Location = new System.Drawing.Point(9, 35);
            this.RtdTRowLbl.Name = "RtdTRowLbl";
            this.RtdTRowLbl.Size = new System.Drawing.Size(70, 13);
            this.RtdTRowLbl.TabIndex = 20;
            this.RtdTRowLbl.Text = "Temperature:";
            // 
            // RtdPair3Lbl
            // 
            this.RtdPair3Lbl.AutoSize = true;
            this.RtdPair3Lbl.Location = new System.Drawing.Point(288, 16);
            this.RtdPair3Lbl.Name = "RtdPair3Lbl";
            this.RtdPair3Lbl.Size = new System.Drawing.Size(34, 13);
            this.RtdPair3Lbl.TabIndex = 19;
            this.RtdPair3Lbl.Text = "Pair 3";
            // 
            // RtdPair2Lbl
            // 
            this.RtdPair2Lbl.AutoSize = true;
            this.RtdPair2Lbl.Location = new System.Drawing.Point(207, 16);
            this.RtdPair2Lbl.Name = "RtdPair2Lbl";
            this.RtdPair2Lbl.Size = new System.Drawing.Size(34, 13);
            this.RtdPair2Lbl.TabIndex = 18;
            this.RtdPair2Lbl.Text = "Pair 2";
            // 
            // Rtd0CPairLbl
            // 
            this.Rtd0CPairLbl.AutoSize = true;
            this.Rtd0CPairLbl.Location = new System.Drawing.Point(123, 16);
            this.Rtd0CPairLbl.Name = "Rtd0CPairLbl";
            this.Rtd0CPairLbl.Size = new System.Drawing.Size(37, 13);
            this.Rtd0CPairLbl.TabIndex = 17;
            this.Rtd0CPairLbl.Text = "At 0°C";
            // 
            // RtdR3Txt
            // 
            this.RtdR3Txt.Location = new System.Drawing.Point(247, 58);
            this.RtdR3Txt.Name = "RtdR3Txt";
            this.RtdR3Txt.Size = new System.Drawing.Size(75, 20);
            this.RtdR3Txt.TabIndex = 4;
            this.RtdR3Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.RtdR3Txt.Leave += new System.EventHandler(this.RtdR3Txt_Leave);
            // 
            // RtdT3Txt
            // 
            this.RtdT3Txt.Location = new System.Drawing.Point(247, 32);
            this.RtdT3Txt.Name = "RtdT3Txt";
            this.RtdT3Txt.Size = new System.Drawing.Size(75, 20);
            this.RtdT3Txt.TabIndex = 3;
            this.RtdT3Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.RtdT3Txt.Leave += new System.EventHandler(this.RtdT3Txt_Leave);
            // 
            // RtdR2Txt
            // 
            this.RtdR2Txt.Location = new System.Drawing.Point(166, 58);
            this.RtdR2Txt.Name = "RtdR2Txt";
            this.RtdR2Txt.Size = new System.Drawing.Size(75, 20);
            this.RtdR2Txt.TabIndex = 2;
            this.RtdR2Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.RtdR2Txt.Leave += new System.EventHandler(this.RtdR2Txt_Leave);
            // 
            // RtdT2Txt
            // 
            this.RtdT2Txt.Location = new System.Drawing.Point(166, 32);
            this.RtdT2Txt.Name = "RtdT2Txt";
            this.RtdT2Txt.Size = new System.Drawing.Size(75, 20);
            this.RtdT2Txt.TabIndex = 1;
            this.RtdT2Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.RtdT2Txt.Leave += new System.EventHandler(this.RtdT2Txt_Leave);
            // 
            // RtdR1Txt
            // 
            this.RtdR1Txt.Location = new System.Drawing.Point(85, 58);
            this.RtdR1Txt.Name = "RtdR1Txt";
            this.RtdR1Txt.Size = new System.Drawing.Size(75, 20);
            this.RtdR1Txt.TabIndex = 0;
            this.RtdR1Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.RtdR1Txt.Leave += new System.EventHandler(this.RtdR1Txt_Leave);
            // 
            // LinearTab
            // 
            this.LinearTab.Controls.Add(this.LinearDesc);
            this.LinearTab.Controls.Add(this.LinearCalGrp);
            this.LinearTab.Controls.Add(this.LinearRTPairGrp);
            this.LinearTab.Location = new System.Drawing.Point(4, 22);
            this.LinearTab.Name = "LinearTab";
            this.LinearTab.Size = new System.Drawing.Size(537, 310);
            this.LinearTab.TabIndex = 2;
            this.LinearTab.Text = "Linear";
            this.LinearTab.UseVisualStyleBackColor = true;
            // 
            // LinearDesc
            // 
            this.LinearDesc.Location = new System.Drawing.Point(6, 5);
            this.LinearDesc.Name = "LinearDesc";
            this.LinearDesc.Size = new System.Drawing.Size(525, 44);
            this.LinearDesc.TabIndex = 9;
            this.LinearDesc.Text = resources.GetString("LinearDesc.Text");
            // 
            // LinearCalGrp
            // 
            this.LinearCalGrp.Controls.Add(this.LinearCalOffsetLbl);
            this.LinearCalGrp.Controls.Add(this.LinearCalSlopeLbl);
            this.LinearCalGrp.Controls.Add(this.LinearCalOffsetTxt);
            this.LinearCalGrp.Controls.Add(this.LinearCalSlopeTxt);
            this.LinearCalGrp.Location = new System.Drawing.Point(6, 148);
            this.LinearCalGrp.Name = "LinearCalGrp";
            this.LinearCalGrp.Size = new System.Drawing.Size(525, 156);
            this.LinearCalGrp.TabIndex = 7;
            this.LinearCalGrp.TabStop = false;
            this.LinearCalGrp.Text = "Calibration Parameters";
            // 
            // LinearCalOffsetLbl
            // 
            this.LinearCalOffsetLbl.AutoSize = true;
            this.LinearCalOffsetLbl.Location = new System.Drawing.Point(41, 67);
            this.LinearCalOffsetLbl.Name = "LinearCalOffsetLbl";
            this.LinearCalOffsetLbl.Size = new System.Drawing.Size(38, 13);
            this.LinearCalOffsetLbl.TabIndex = 16;
            this.LinearCalOffsetLbl.Text = "Offset:";
            // 
            // LinearCalSlopeLbl
            // 
            this.LinearCalSlopeLbl.AutoSize = true;
            this.LinearCalSlopeLbl.Location = new System.Drawing.Point(42, 41);
            this.LinearCalSlopeLbl.Name = "LinearCalSlopeLbl";
            this.LinearCalSlopeLbl.Size = new System.Drawing.Size(37, 13);
            this.LinearCalSlopeLbl.TabIndex = 15;
            this.LinearCalSlopeLbl.Text = "Slope:";
            // 
            // LinearCalOffsetTxt
            // 
            this.LinearCalOffsetTxt.Location = new System.Drawing.Point(85, 64);
            this.LinearCalOffsetTxt.Name = "LinearCalOffsetTxt";
            this.LinearCalOffsetTxt.Size = new System.Drawing.Size(75, 20);
            this.LinearCalOffsetTxt.TabIndex = 1;
            this.LinearCalOffsetTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.LinearCalOffsetTxt.Leave += new System.EventHandler(this.LinearCalOffsetTxt_Leave);
            // 
            // LinearCalSlopeTxt
            // 
            this.LinearCalSlopeTxt.Location = new System.Drawing.Point(85, 38);
            this.LinearCalSlopeTxt.Name = "LinearCalSlopeTxt";
            this.LinearCalSlopeTxt.Size = new System.Drawing.Size(75, 20);
            this.LinearCalSlopeTxt.TabIndex = 0;
            this.LinearCalSlopeTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.LinearCalSlopeTxt.Leave += new System.EventHandler(this.LinearCalSlopeTxt_Leave);
            // 
            // LinearRTPairGrp
            // 
            this.LinearRTPairGrp.Controls.Add(this.LinearVRowLbl);
            this.LinearRTPairGrp.Controls.Add(this.LinearTRowLbl);
            this.LinearRTPairGrp.Controls.Add(this.LinearPair2Lbl);
            this.LinearRTPairGrp.Controls.Add(this.LinearPair1Lbl);
            this.LinearRTPairGrp.Controls.Add(this.LinearV2Txt);
            this.LinearRTPairGrp.Controls.Add(this.LinearT2Txt);
            this.LinearRTPairGrp.Controls.Add(this.LinearV1Txt);
            this.LinearRTPairGrp.Controls.Add(this.LinearT1Txt);
            this.LinearRTPairGrp.Location = new System.Drawing.Point(6, 52);
            this.LinearRTPairGrp.Name = "LinearRTPairGrp";
            this.LinearRTPairGrp.Size = new System.Drawing.Size(525, 90);
            this.LinearRTPairGrp.TabIndex = 6;
            this.LinearRTPairGrp.TabStop = false;
            this.LinearRTPairGrp.Text = "Calibration Pairs";
            // 
            // LinearVRowLbl
            // 
            this.LinearVRowLbl.AutoSize = true;
            this.LinearVRowLbl.Location = new System.Drawing.Point(33, 61);
            this.LinearVRowLbl.Name = "LinearVRowLbl";
            this.LinearVRowLbl.Size = new System.Drawing.Size(46, 13);
            this.LinearVRowLbl.TabIndex = 21;
            this.LinearVRowLbl.Text = "Voltage:";
            // 
            // LinearTRowLbl
            // 
            this.LinearTRowLbl.AutoSize = true;
            this.LinearTRowLbl.Location = new System.Drawing.Point(9, 35);
            this.LinearTRowLbl.Name = "LinearTRowLbl";
            this.LinearTRowLbl.Size = new System.Drawing.Size(70, 13);
            this.LinearTRowLbl.TabIndex = 20;
            this.LinearTRowLbl.Text = "Temperature:";
            // 
            // LinearPair2Lbl
            // 
            this.LinearPair2Lbl.AutoSize = true;
            this.LinearPair2Lbl.Location = new System.Drawing.Point(207, 16);
            this.LinearPair2Lbl.Name = "LinearPair2Lbl";
            this.LinearPair2Lbl.Size = new System.Drawing.Size(34, 13);
            this.LinearPair2Lbl.TabIndex = 18;
            this.LinearPair2Lbl.Text = "Pair 2";
            // 
            // LinearPair1Lbl
            // 
            this.LinearPair1Lbl.AutoSize = true;
            this.LinearPair1Lbl.Location = new System.Drawing.Point(126, 16);
            this.LinearPair1Lbl.Name = "LinearPair1Lbl";
            this.LinearPair1Lbl.Size = new System.Drawing.Size(34, 13);
            this.LinearPair1Lbl.TabIndex = 17;
            this.LinearPair1Lbl.Text = "Pair 1";
            // 
            // LinearV2Txt
            // 
            this.LinearV2Txt.Location = new System.Drawing.Point(166, 58);
            this.LinearV2Txt.Name = "LinearV2Txt";
            this.LinearV2Txt.Size = new System.Drawing.Size(75, 20);
            this.LinearV2Txt.TabIndex = 3;
            this.LinearV2Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.LinearV2Txt.Leave += new System.EventHandler(this.LinearV2Txt_Leave);
            // 
            // LinearT2Txt
            // 
            this.LinearT2Txt.Location = new System.Drawing.Point(166, 32);
            this.LinearT2Txt.Name = "LinearT2Txt";
            this.LinearT2Txt.Size = new System.Drawing.Size(75, 20);
            this.LinearT2Txt.TabIndex = 2;
            this.LinearT2Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.LinearT2Txt.Leave += new System.EventHandler(this.LinearT2Txt_Leave);
            // 
            // LinearV1Txt
            // 
            this.LinearV1Txt.Location = new System.Drawing.Point(85, 58);
            this.LinearV1Txt.Name = "LinearV1Txt";
            this.LinearV1Txt.Size = new System.Drawing.Size(75, 20);
            this.LinearV1Txt.TabIndex = 1;
            this.LinearV1Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.LinearV1Txt.Leave += new System.EventHandler(this.LinearV1Txt_Leave);
            // 
            // LinearT1Txt
            // 
            this.LinearT1Txt.Location = new System.Drawing.Point(85, 32);
            this.LinearT1Txt.Name = "LinearT1Txt";
            this.LinearT1Txt.Size = new System.Drawing.Size(75, 20);
            this.LinearT1Txt.TabIndex = 0;
            this.LinearT1Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.LinearT1Txt.Leave += new System.EventHandler(this.LinearT1Txt_Leave);
            // 
            // CancelBtn
            // 
            this.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CancelBtn.Location = new System.Drawing.Point(477, 375);
            this.CancelBtn.Name = "CancelBtn";
            this.CancelBtn.Size = new System.Drawing.Size(80, 25);
            this.CancelBtn.TabIndex = 5;
            this.CancelBtn.Text = "&Cancel";
            this.CancelBtn.UseVisualStyleBackColor = true;
            // 
            // OkBtn
            // 
            this.OkBtn.Location = new System.Drawing.Point(391, 375);
            this.OkBtn.Name = "OkBtn";
            this.OkBtn.Size = new System.Drawing.Size(80, 25);
            this.OkBtn.TabIndex = 4;
            this.OkBtn.Text = "&OK";
            this.OkBtn.UseVisualStyleBackColor = true;
            this.OkBtn.Click += new System.EventHandler(this.OkBtn_Click);
            // 
            // DescTxt
            // 
            this.DescTxt.Location = new System.Drawing.Point(107, 354);
            this.DescTxt.Name = "DescTxt";
            this.DescTxt.Size = new System.Drawing.Size(268, 20);
            this.DescTxt.TabIndex = 6;
            // 
            // NameTxt
            // 
            this.NameTxt.Location = new System.Drawing.Point(107, 380);
            this.NameTxt.Name = "NameTxt";
            this.NameTxt.Size = new System.Drawing.Size(100, 20);
            this.NameTxt.TabIndex = 7;
            // 
            // DescLbl
            // 
            this.DescLbl.AutoSize = true;
            this.DescLbl.Location = new System.Drawing.Point(12, 357);
            this.DescLbl.Name = "DescLbl";
            this.DescLbl.Size = new System.Drawing.Size(63, 13);
            this.DescLbl.TabIndex = 8;
            this.DescLbl.Text = "Description:";
            // 
            // NameLbl
            // 
            this.NameLbl.AutoSize = true;
            this.NameLbl.Location = new System.Drawing.Point(12, 383);
            this.NameLbl.Name = "NameLbl";
            this.NameLbl.Size = new System.Drawing.Size(74, 13);
            this.NameLbl.TabIndex = 9;
            this.NameLbl.Text = "Sensor Name:";
            // 
            // SensorEditor
            // 
            this.AcceptButton = this.OkBtn;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.CancelBtn;
            this.ClientSize = new System.Drawing.Size(569, 413);
            this.Controls.Add(this.NameLbl);
            this.Controls.Add(this.DescLbl);
            this.Controls.Add(this.NameTxt);
            this.Controls.Add(this.DescTxt);
            this.Controls.Add(this.SensorTabs);
            this.Controls.Add(this.CancelBtn);
            this.Controls.Add(this.OkBtn);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SensorEditor";
            this.Text = "Edit Temperature Sensor Profile";
            this.Load += new System.EventHandler(this.SensorEditor_Load);
            this.SensorTabs.ResumeLayout(false);
            this.ThermistorTab.ResumeLayout(false);
            this.ThermSHHGrp.ResumeLayout(false);
            this.ThermSHHGrp.PerformLayout();
            this.ThermConvGrp.ResumeLayout(false);
            this.ThermConvGrp.PerformLayout();
            this.ThermRTGrp.ResumeLayout(false);
            this.ThermRTGrp.PerformLayout();
            this.RtdTab.ResumeLayout(false);
            this.RtdCalGrp.ResumeLayout(false);
            this.RtdCalGrp.PerformLayout();
            this.RtdRTPairGrp.ResumeLayout(false);
            this.RtdRTPairGrp.PerformLayout();
            this.LinearTab.ResumeLayout(false);
            this.LinearCalGrp.ResumeLayout(false);
            this.LinearCalGrp.PerformLayout();
            this.LinearRTPairGrp.ResumeLayout(false);
            this.LinearRTPairGrp.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
