/*
 * A WinForms user control that shows one PTC10K module's settings and readings and writes the
 * user's edits back to it. ApplyConfig loads a saved configuration into the sensor list, radio
 * buttons and TempInput fields, and also writes the setpoint and limits straight to the module.
 * After that, event handlers keep Module in step with each edit, and HandleIO refreshes the
 * read-only monitor boxes each time it is called. Calibration mode is state shared by the control
 * and the module: UIUseCal switches Module.UseCalibration and every TempInput together, and the
 * InputChanged handlers read Module.UseCalibration to choose between Temperature and Voltage.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Fenlerio.UsbKit {
    public class PTC10KCtl : UserControl {
        /// <summary>
        /// Always the first combo item. IsSensorCalSelected treats this text, or an empty
        /// selection, as "no calibration".
        /// </summary>
        private const string SENSOR_NOCAL = "(None)";
        /// <summary>
        /// The constructor applies this to the four TempInputs, replacing the designer's value of
        /// 4. HandleIO also uses it to build the "N3" format.
        /// </summary>
        private const int DISPLAY_PRECISION = 3;
        private PTC10K Module;
        /// <summary>
        /// Rebuilt on every successful sensor enumeration and keyed by sensor name. Dictionary.Add
        /// throws ArgumentException if two sensors share a name.
        /// </summary>
        private Dictionary<string, TempSensor> SensorList;

        private IContainer components;
        private GroupBox StatusGrp;
        private GroupBox ControlGrp;
        private GroupBox MonitorGrp;
        private TextBox ActVMonTxt;
        private TextBox ActTMonTxt;
        private Label ActTMonUnits;
        private Label ActTMonLbl;
        private Label ActVMonUnits;
        private Label ActVMonLbl;
        private Label TrimVLbl;
        private Label SetVLbl;
        private Label TLimLowLbl;
        private Label TLimHighLbl;
        private GroupBox SensorGrp;
        private Button NewCalBtn;
        private Button EditCalBtn;
        private ComboBox SensorCmb;
        private GroupBox EnableSrcGrp;
        private GroupBox SetSrcGrp;
        private RadioButton EnableIntRad;
        private RadioButton EnableExtRad;
        private RadioButton SetIntRad;
        private RadioButton SetExtRad;
        private TempInput TrimpotInp;
        private TempInput SetpointInp;
        private TempInput TLimLowInp;
        private TempInput TLimHighInp;
        private Label SensorCalLbl;
        private CheckBox EnableChk;
        private Label SetTMonUnits;
        private Label SetTMonLbl;
        private Label SetVMonUnits;
        private Label SetVMonLbl;
        private TextBox SetTMonTxt;
        private TextBox SetVMonTxt;

        /// <summary>
        /// InitializeComponent must run first, because it creates the TempInput fields that the
        /// later lines assign to.
        /// </summary>
        public PTC10KCtl(PTC10K ParentModule) {
            this.InitializeComponent();
            this.Module = ParentModule;
            this.TrimpotInp.Module = this.Module;
            this.SetpointInp.Module = this.Module;
            this.TLimHighInp.Module = this.Module;
            this.TLimLowInp.Module = this.Module;
            this.TrimpotInp.Precision = DISPLAY_PRECISION;
            this.SetpointInp.Precision = DISPLAY_PRECISION;
            this.TLimHighInp.Precision = DISPLAY_PRECISION;
            this.TLimLowInp.Precision = DISPLAY_PRECISION;
        }

        public void ApplyConfig(PTC10KCfg Config) {
            // Update sensors
            this.UIUpdateSensorList();
            // Calibration is used only if the config asks for it and its sensor name is among the
            // freshly listed items. Otherwise the control falls back to "(None)" and voltage mode.
            bool UseCal = (Config.UseCalibration && this.SensorCmb.Items.Contains(Config.Sensor));
            if (UseCal) {
                this.SensorCmb.SelectedItem = Config.Sensor;
            } else {
                this.SensorCmb.SelectedItem = SENSOR_NOCAL;
            }
            // UIUseCal must run before the values below are written, so each TempInput is already
            // in the right unit mode.
            this.UIUseCal(UseCal);

            // Update source
            if (Config.SetSource == PTCSourceEnum.Internal) {
                this.SetIntRad.Checked = true;
            } else {
                this.SetExtRad.Checked = true;
            }

            // Setpoint
            if (UseCal) {
                // The same stored value is read as a temperature when calibrated and as a voltage
                // when not.
                this.SetpointInp.Temperature = Config.Setpoint;
            } else {
                this.SetpointInp.Voltage = Config.Setpoint;
            }
            // Enforce defaults even if the control isn't visible
            this.Module.Setpoint = Config.Setpoint;

            // Update enable sources now that setpoint inputs are updated
            if (Config.EnableSource == PTCSourceEnum.Internal) {
                this.EnableIntRad.Checked = true;
            } else {
                this.EnableExtRad.Checked = true;
            }
            // Setting Checked raises CheckedChanged only when the value actually changes, and that
            // handler is what writes Module.Enabled.
            this.EnableChk.Checked = Config.Enabled;

            // Output limits
            if (UseCal) {
                this.TLimHighInp.Temperature = Config.TempLimitHigh;
            } else {
                this.TLimHighInp.Voltage = Config.TempLimitHigh;
            }
            // Like the setpoint, both limits are pushed to the module directly as well as being
            // shown.
            this.Module.TempLimitHigh = Config.TempLimitHigh;
            if (UseCal) {
                this.TLimLowInp.Temperature = Config.TempLimitLow;
            } else {
                this.TLimLowInp.Voltage = Config.TempLimitLow;
            }
            this.Module.TempLimitLow = Config.TempLimitLow;
        }

        /// <summary>
        /// Meant to be called repeatedly. It reads the module's current values and formats them
        /// into the monitor text boxes.
        /// </summary>
        public void HandleIO() {
            // "N" with 3 gives group separators and three decimals: for example, 1234.5 becomes
            // "1,234.500" in an en-US culture.
            string Format = "N" + DISPLAY_PRECISION;
            // Always update the V(set) and V(act) fields for feedback
            this.ActVMonTxt.Text = this.Module.ActualRaw.ToString(Format);
            this.SetVMonTxt.Text = this.Module.SetTMonV.ToString(Format);
            // Now update temp if available and visible
            if (this.Module.UseCalibration) {
                // The temperature boxes are refreshed only in calibrated mode; UIUseCal hides them
                // otherwise.
                this.ActTMonTxt.Text = this.Module.Actual.ToString(Format);
                this.SetTMonTxt.Text = this.Module.SetTMonT.ToString(Format);
            }
        }

        #region User Interface
        private void SensorCmb_SelectedIndexChanged(object sender, EventArgs e) {
            this.UIUseCal(this.IsSensorCalSelected);
        }
        /// <summary>
        /// True only when the combo shows a real sensor name: for example, "" gives false and
        /// "(None)" gives false.
        /// </summary>
        private bool IsSensorCalSelected {
            get {
                bool IsNull = string.IsNullOrEmpty(this.SensorCmb.Text);
                bool IsNone = this.SensorCmb.Text == SENSOR_NOCAL;
                return (!IsNull && !IsNone);
            }
        }
        private void SensorCmb_DropDown(object sender, EventArgs e) {
            this.UIUpdateSensorList();
        }
        /// <summary>
        /// Called when the drop-down opens and after a profile is saved, so files added since the
        /// last enumeration appear.
        /// </summary>
        private void UIUpdateSensorList() {
            List<TempSensor> Sensors = new List<TempSensor>();
            // The selection is captured before Items.Clear and restored by value at the end, so a
            // refresh does not lose the user's choice.
            string selected = (string)this.SensorCmb.SelectedItem;
            if (!this.Module.GetSensorList(Sensors)) {
                MessageBox.Show("Unable to retrieve sensor list.", "Enumeration Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                // On failure the old items and SensorList are left as they were.
                return;
            }
            this.SensorList = new Dictionary<string, TempSensor>();
            this.SensorCmb.Items.Clear();
            this.SensorCmb.Items.Add(SENSOR_NOCAL);
            foreach (TempSensor Sensor in Sensors) {
                this.SensorCmb.Items.Add(Sensor.Name);
                this.SensorList.Add(Sensor.Name, Sensor);
            }
            this.SensorCmb.SelectedItem = selected;
        }
        /// <summary>
        /// Switches between voltage and temperature mode while keeping the stored limits. Both
        /// limits are read through FromTemp before UseCalibration changes, then converted back
        /// through ToTemp under the new mode.
        /// </summary>
        private void UIUseCal(bool Cal) {
            double hi = this.Module.FromTemp(this.Module.TempLimitHigh);
            double lo = this.Module.FromTemp(this.Module.TempLimitLow);
            double t1 = 0;
            double t2 = 0;

            //  When changing the use of cals, we have to convert
            //  the data stored within the module then re-format
            //  the values into the relevant inputs.

            if (Cal) {
                // The sensor name is given to the module before calibration is switched on, so
                // later conversions use the selected profile.
                this.Module.TempSensor = this.SensorCmb.Text;
            }
            this.Module.UseCalibration = Cal;
            this.TrimpotInp.UseCalibration = Cal;
            this.SetpointInp.UseCalibration = Cal;
            this.TLimHighInp.UseCalibration = Cal;
            this.TLimLowInp.UseCalibration = Cal;

            // Fix the swapped limits when converting to temp
            t1 = this.Module.ToTemp(lo);
            t2 = this.Module.ToTemp(hi);
            if (Cal) {
                // The conversion can reverse the order of the limits. For example, if t1 = 3.5 and
                // t2 = 1.5, Low gets 1.5 and High gets 3.5.
                this.TLimLowInp.Temperature = Math.Min(t1, t2);
                this.TLimHighInp.Temperature = Math.Max(t1, t2);
            } else {
                this.TLimLowInp.Voltage = Math.Min(t1, t2);
                this.TLimHighInp.Voltage = Math.Max(t1, t2);
            }

            //  Edit calibration
            this.EditCalBtn.Visible = Cal;

            //  Actual temperature
            this.ActTMonLbl.Visible = Cal;
            this.ActTMonTxt.Visible = Cal;
            this.ActTMonUnits.Visible = Cal;

            // Setpoint temperature
            this.UISetpointExt(this.Module.SetSource == PTCSourceEnum.External);
        }

        /// <summary>
        /// CheckedChanged fires on both the radio being cleared and the one being checked. The
        /// guard acts only on the newly checked one, so the module is updated once.
        /// </summary>
        private void SetExtRad_CheckedChanged(object sender, EventArgs e) {
            if (this.SetExtRad.Checked) {
                this.UISetpointExt(true);
            }
        }
        private void SetIntRad_CheckedChanged(object sender, EventArgs e) {
            if (this.SetIntRad.Checked) {
                this.UISetpointExt(false);
            }
        }
        /// <summary>
        /// Records the setpoint source in the module and shows the matching rows. State true means
        /// external.
        /// </summary>
        private void UISetpointExt(bool State) {
            bool Inv = !State;
            this.Module.SetSource = (State) ? PTCSourceEnum.External : PTCSourceEnum.Internal;

            // Setpoint, internal: V(trim)
            this.TrimVLbl.Visible = false;
            // The trimpot row is hidden in both modes.
            this.TrimpotInp.Visible = false;
            // Setpoint, external: V(set)
            this.SetVLbl.Visible = State;
            this.SetpointInp.Visible = State;
            // The setpoint monitor rows are shown only for the internal source.
            this.SetVMonLbl.Visible = Inv;
            this.SetVMonTxt.Visible = Inv;
            this.SetVMonUnits.Visible = Inv;
            // The setpoint temperature row also needs calibration: for example, internal source
            // without calibration shows the volts box but hides the temperature box.
            Inv &= this.Module.UseCalibration;
            this.SetTMonLbl.Visible = Inv;
            this.SetTMonTxt.Visible = Inv;
            this.SetTMonUnits.Visible = Inv;
        }

        private void EnableExtRad_CheckedChanged(object sender, EventArgs e) {
            if (this.EnableExtRad.Checked) {
                this.UIEnableExt(true);
            }
        }
        private void EnableIntRad_CheckedChanged(object sender, EventArgs e) {
            if (this.EnableIntRad.Checked) {
                this.UIEnableExt(false);
            }
        }
        /// <summary>
        /// The Enable Output checkbox is shown only when enable comes from the external source.
        /// </summary>
        private void UIEnableExt(bool State) {
            this.Module.EnableSource = (State) ? PTCSourceEnum.External : PTCSourceEnum.Internal;
            this.EnableChk.Visible = State;
        }
        private void EnableChk_CheckedChanged(object sender, EventArgs e) {
            this.Module.Enabled = this.EnableChk.Checked;
        }
        /// <summary>
        /// Opens the editor on the module's active sensor. On OK it saves back to the file the
        /// profile was loaded from, then rebuilds the list and reapplies the calibration mode so
        /// the inputs are converted with the edited data.
        /// </summary>
        private void EditCalBtn_Click(object sender, EventArgs e) {
            TempSensor Sensor = this.Module.GetActiveSensor();
            if (Sensor.ShowEditor(this) == DialogResult.OK) {
                // Save the file and update all of the inputs
                if (!Sensor.SaveFile(Sensor.PathLoadedFrom)) {
                    // A failed save is only reported. The list refresh and mode reapply below
                    // still run.
                    MessageBox.Show(this, "Unable to save the configuration profile to the specified location.",
                        "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                this.UIUpdateSensorList();
                this.UIUseCal(this.IsSensorCalSelected);
            }
        }

        /// <summary>
        /// Creates a blank profile, lets the user edit it, then asks where to save it.
        /// </summary>
        private void NewCalBtn_Click(object sender, EventArgs e) {
            TempSensor Sensor = new TempSensor();
            Sensor.SensorType = SensorTypeEnum.None;
            SaveFileDialog Save = new SaveFileDialog();
            Save.AddExtension = true;
            Save.DefaultExt = TempSensor.DefaultExtension;
            Save.InitialDirectory = TempSensor.DefaultSensorFolder;
            // Hide the wildcard and show it as an extension
            Save.Filter = string.Format("{0} (*{1})|*{1}||",
                TempSensor.FileTypeDescription, TempSensor.DefaultExtension);
            Save.CheckPathExists = true;
            Save.CheckFileExists = false;
            Save.OverwritePrompt = true;
            Save.ValidateNames = true;
            Save.Title = "Save Sensor Profile";
            // The save dialog is not shown at all if the editor is cancelled.
            if (Sensor.ShowEditor(this) == DialogResult.OK) {
                do {
                    // The save dialog reopens until SaveFile succeeds. Cancelling it returns
                    // without refreshing, which discards the new profile.
                    if (Save.ShowDialog(this) != DialogResult.OK) {
                        return;
                    }
                } while (!Sensor.SaveFile(Save.FileName));
                // Update the active sensor, refresh list, use cal
                this.UIUpdateSensorList();
                this.UIUseCal(this.IsSensorCalSelected);
            }
        }

        /// <summary>
        /// Each input handler reads the value in the unit that matches the module's current mode.
        /// </summary>
        private void TrimpotInp_InputChanged(object Sender) {
            if (this.Module.UseCalibration) {
                this.Module.Trimpot = this.TrimpotInp.Temperature;
            } else {
                this.Module.Trimpot = this.TrimpotInp.Voltage;
            }
        }

        private void SetpointInp_InputChanged(object Sender) {
            if (this.Module.UseCalibration) {
                this.Module.Setpoint = this.SetpointInp.Temperature;
            } else {
                this.Module.Setpoint = this.SetpointInp.Voltage;
            }
        }

        private void TLimHighInp_InputChanged(object Sender) {
            if (this.Module.UseCalibration) {
                this.Module.TempLimitHigh = this.TLimHighInp.Temperature;
            } else {
                this.Module.TempLimitHigh = this.TLimHighInp.Voltage;
            }
        }

        private void TLimLowInp_InputChanged(object Sender) {
            if (this.Module.UseCalibration) {
                this.Module.TempLimitLow = this.TLimLowInp.Temperature;
            } else {
                this.Module.TempLimitLow = this.TLimLowInp.Voltage;
            }
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Disposes the designer's component container, if one was created, before the base class
        /// cleans up.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && (this.components != null)) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds and lays out the child controls and connects their event handlers.
        /// </summary>
        private void InitializeComponent() {
            this.StatusGrp = new GroupBox();
            this.TrimpotInp = new TempInput();
            this.EnableSrcGrp = new GroupBox();
            this.EnableIntRad = new RadioButton();
            this.EnableExtRad = new RadioButton();
            this.SetSrcGrp = new GroupBox();
            this.SetIntRad = new RadioButton();
            this.SetExtRad = new RadioButton();
            this.SensorGrp = new GroupBox();
            this.SensorCalLbl = new Label();
            this.NewCalBtn = new Button();
            this.EditCalBtn = new Button();
            this.SensorCmb = new ComboBox();
            this.TrimVLbl = new Label();
            this.ControlGrp = new GroupBox();
            this.EnableChk = new CheckBox();
            this.TLimLowInp = new TempInput();
            this.TLimHighInp = new TempInput();
            this.SetpointInp = new TempInput();
            this.TLimLowLbl = new Label();
            this.TLimHighLbl = new Label();
            this.SetVLbl = new Label();
            this.MonitorGrp = new GroupBox();
            this.SetTMonUnits = new Label();
            this.SetTMonLbl = new Label();
            this.SetVMonUnits = new Label();
            this.SetVMonLbl = new Label();
            this.SetTMonTxt = new TextBox();
            this.SetVMonTxt = new TextBox();
            this.ActTMonUnits = new Label();
            this.ActTMonLbl = new Label();
            this.ActVMonUnits = new Label();
            this.ActVMonLbl = new Label();
            this.ActTMonTxt = new TextBox();
            this.ActVMonTxt = new TextBox();
            this.StatusGrp.SuspendLayout();
            this.EnableSrcGrp.SuspendLayout();
            this.SetSrcGrp.SuspendLayout();
            this.SensorGrp.SuspendLayout();
            this.ControlGrp.SuspendLayout();
            this.MonitorGrp.SuspendLayout();
            this.SuspendLayout();
            // 
            // StatusGrp
            // 
            this.StatusGrp.Controls.Add(this.TrimpotInp);
            this.StatusGrp.Controls.Add(this.EnableSrcGrp);
            this.StatusGrp.Controls.Add(this.SetSrcGrp);
            this.StatusGrp.Controls.Add(this.SensorGrp);
            this.StatusGrp.Controls.Add(this.TrimVLbl);
            this.StatusGrp.Location = new Point(0, 0);
            this.StatusGrp.Name = "StatusGrp";
            this.StatusGrp.Size = new Size(507, 141);
            this.StatusGrp.TabIndex = 0;
            this.StatusGrp.TabStop = false;
            this.StatusGrp.Text = "Hardware Status";
            // 
            // TrimpotInp
            // 
            this.TrimpotInp.Location = new Point(293, 115);
            this.TrimpotInp.Name = "TrimpotInp";
            this.TrimpotInp.Precision = 4;
            this.TrimpotInp.Size = new Size(208, 20);
            this.TrimpotInp.TabIndex = 15;
            this.TrimpotInp.Temperature = 0D;
            this.TrimpotInp.Voltage = 0D;
            this.TrimpotInp.InputChanged += new WEIInputEvent(this.TrimpotInp_InputChanged);
            // 
            // EnableSrcGrp
            // 
            this.EnableSrcGrp.Controls.Add(this.EnableIntRad);
            this.EnableSrcGrp.Controls.Add(this.EnableExtRad);
            this.EnableSrcGrp.Location = new Point(344, 19);
            this.EnableSrcGrp.Name = "EnableSrcGrp";
            this.EnableSrcGrp.Size = new Size(157, 68);
            this.EnableSrcGrp.TabIndex = 14;
            this.EnableSrcGrp.TabStop = false;
            this.EnableSrcGrp.Text = "Enable Source Jumper";
            // 
            // EnableIntRad
            // 
            this.EnableIntRad.AutoSize = true;
            this.EnableIntRad.Location = new Point(6, 42);
            this.EnableIntRad.Name = "EnableIntRad";
            this.EnableIntRad.Size = new Size(96, 17);
            this.EnableIntRad.TabIndex = 1;
            this.EnableIntRad.TabStop = true;
            this.EnableIntRad.Text = "Internal Enable";
            this.EnableIntRad.UseVisualStyleBackColor = true;
            this.EnableIntRad.CheckedChanged += new EventHandler(this.EnableIntRad_CheckedChanged);
            // 
            // EnableExtRad
            // 
            this.EnableExtRad.AutoSize = true;
            this.EnableExtRad.Location = new Point(6, 19);
            this.EnableExtRad.Name = "EnableExtRad";
            this.EnableExtRad.Size = new Size(99, 17);
            this.EnableExtRad.TabIndex = 0;
            this.EnableExtRad.TabStop = true;
            this.EnableExtRad.Text = "External Enable";
            this.EnableExtRad.UseVisualStyleBackColor = true;
            this.EnableExtRad.CheckedChanged += new EventHandler(this.EnableExtRad_CheckedChanged);
            // 
            // SetSrcGrp
            // 
            this.SetSrcGrp.Controls.Add(this.SetIntRad);
            this.SetSrcGrp.Controls.Add(this.SetExtRad);
            this.SetSrcGrp.Location = new Point(180, 19);
            this.SetSrcGrp.Name = "SetSrcGrp";
            this.SetSrcGrp.Size = new Size(158, 68);
            this.SetSrcGrp.TabIndex = 13;
            this.SetSrcGrp.TabStop = false;
            this.SetSrcGrp.Text = "Setpoint Source Jumper";
            // 
            // SetIntRad
            // 
            this.SetIntRad.AutoSize = true;
            this.SetIntRad.Location = new Point(5, 42);
            this.SetIntRad.Name = "SetIntRad";
            this.SetIntRad.Size = new Size(136, 17);
            this.SetIntRad.TabIndex = 1;
            this.SetIntRad.TabStop = true;
            this.SetIntRad.Text = "Internal Voltage Source";
            this.SetIntRad.UseVisualStyleBackColor = true;
            this.SetIntRad.CheckedChanged += new EventHandler(this.SetIntRad_CheckedChanged);
            // 
            // SetExtRad
            // 
            this.SetExtRad.AutoSize = true;
            this.SetExtRad.Location = new Point(5, 19);
            this.SetExtRad.Name = "SetExtRad";
            this.SetExtRad.Size = new Size(139, 17);
            this.SetExtRad.TabIndex = 0;
            this.SetExtRad.TabStop = true;
            this.SetExtRad.Text = "External Voltage Source";
            this.SetExtRad.UseVisualStyleBackColor = true;
            this.SetExtRad.CheckedChanged += new EventHandler(this.SetExtRad_CheckedChanged);
            // 
            // SensorGrp
            // 
            this.SensorGrp.Controls.Add(this.SensorCalLbl);
            this.SensorGrp.Controls.Add(this.NewCalBtn);
            this.SensorGrp.Controls.Add(this.EditCalBtn);
            this.SensorGrp.Controls.Add(this.SensorCmb);
            this.SensorGrp.Location = new Point(6, 19);
            this.SensorGrp.Name = "SensorGrp";
            this.SensorGrp.Size = new Size(168, 116);
            this.SensorGrp.TabIndex = 12;
            this.SensorGrp.TabStop = false;
            this.SensorGrp.Text = "Sensor Calibration";
            // 
            // SensorCalLbl
            // 
            this.SensorCalLbl.Location = new Point(6, 21);
            this.SensorCalLbl.Name = "SensorCalLbl";
            this.SensorCalLbl.Size = new Size(156, 38);
            this.SensorCalLbl.TabIndex = 5;
            this.SensorCalLbl.Text = "Specify a calibration profile to use for converting temps.";
            // 
            // NewCalBtn
            // 
            this.NewCalBtn.Location = new Point(87, 89);
            this.NewCalBtn.Name = "NewCalBtn";
            this.NewCalBtn.Size = new Size(75, 23);
            this.NewCalBtn.TabIndex = 4;
            this.NewCalBtn.Text = "New...";
            this.NewCalBtn.UseVisualStyleBackColor = true;
            this.NewCalBtn.Click += new EventHandler(this.NewCalBtn_Click);
            // 
            // EditCalBtn
            // 
            this.EditCalBtn.Location = new Point(6, 89);
            this.EditCalBtn.Name = "EditCalBtn";
            this.EditCalBtn.Size = new Size(75, 23);
            this.EditCalBtn.TabIndex = 3;
            this.EditCalBtn.Text = "Edit...";
            this.EditCalBtn.UseVisualStyleBackColor = true;
            this.EditCalBtn.Click += new EventHandler(this.EditCalBtn_Click);
            // 
            // SensorCmb
            // 
            this.SensorCmb.DropDownStyle = ComboBoxStyle.DropDownList;
            this.SensorCmb.FormattingEnabled = true;
            this.SensorCmb.Location = new Point(6, 65);
            this.SensorCmb.Name = "SensorCmb";
            this.SensorCmb.Size = new Size(156, 21);
            this.SensorCmb.TabIndex = 2;
            this.SensorCmb.DropDown += new EventHandler(this.SensorCmb_DropDown);
            this.SensorCmb.SelectedIndexChanged += new EventHandler(this.SensorCmb_SelectedIndexChanged);
            // 
            // TrimVLbl
            // 
            this.TrimVLbl.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.TrimVLbl.AutoSize = true;
            this.TrimVLbl.Location = new Point(200, 118);
            this.TrimVLbl.Name = "TrimVLbl";
            this.TrimVLbl.Size = new Size(87, 13);
            this.TrimVLbl.TabIndex = 8;
            this.TrimVLbl.Text = "Setpoint Trimpot:";
            // 
            // ControlGrp
            // 
            this.ControlGrp.Controls.Add(this.EnableChk);
            this.ControlGrp.Controls.Add(this.TLimLowInp);
            this.ControlGrp.Controls.Add(this.TLimHighInp);
            this.ControlGrp.Controls.Add(this.SetpointInp);
            this.ControlGrp.Controls.Add(this.TLimLowLbl);
            this.ControlGrp.Controls.Add(this.TLimHighLbl);
            this.ControlGrp.Controls.Add(this.SetVLbl);
            this.ControlGrp.Location = new Point(0, 147);
            this.ControlGrp.Name = "ControlGrp";
            this.ControlGrp.Size = new Size(507, 96);
            this.ControlGrp.TabIndex = 1;
            this.ControlGrp.TabStop = false;
            this.ControlGrp.Text = "Computer Controlled Settings";
            // 
            // EnableChk
            // 
            this.EnableChk.AutoSize = true;
            this.EnableChk.Location = new Point(12, 46);
            this.EnableChk.Name = "EnableChk";
            this.EnableChk.Size = new Size(94, 17);
            this.EnableChk.TabIndex = 28;
            this.EnableChk.Text = "Enable Output";
            this.EnableChk.UseVisualStyleBackColor = true;
            this.EnableChk.CheckedChanged += new EventHandler(this.EnableChk_CheckedChanged);
            // 
            // TLimLowInp
            // 
            this.TLimLowInp.Location = new Point(293, 70);
            this.TLimLowInp.Name = "TLimLowInp";
            this.TLimLowInp.Precision = 4;
            this.TLimLowInp.Size = new Size(208, 20);
            this.TLimLowInp.TabIndex = 27;
            this.TLimLowInp.Temperature = 0D;
            this.TLimLowInp.Voltage = 0D;
            this.TLimLowInp.InputChanged += new WEIInputEvent(this.TLimLowInp_InputChanged);
            // 
            // TLimHighInp
            // 
            this.TLimHighInp.Location = new Point(293, 44);
            this.TLimHighInp.Name = "TLimHighInp";
            this.TLimHighInp.Precision = 4;
            this.TLimHighInp.Size = new Size(208, 20);
            this.TLimHighInp.TabIndex = 26;
            this.TLimHighInp.Temperature = 0D;
            this.TLimHighInp.Voltage = 0D;
            this.TLimHighInp.InputChanged += new WEIInputEvent(this.TLimHighInp_InputChanged);
            // 
            // SetpointInp
            // 
            this.SetpointInp.Location = new Point(61, 19);
            this.SetpointInp.Name = "SetpointInp";
            this.SetpointInp.Precision = 4;
            this.SetpointInp.Size = new Size(208, 20);
            this.SetpointInp.TabIndex = 25;
            this.SetpointInp.Temperature = 0D;
            this.SetpointInp.Voltage = 0D;
            this.SetpointInp.InputChanged += new WEIInputEvent(this.SetpointInp_InputChanged);
            // 
            // TLimLowLbl
            // 
            this.TLimLowLbl.AutoSize = true;
            this.TLimLowLbl.Location = new Point(173, 73);
            this.TLimLowLbl.Name = "TLimLowLbl";
            this.TLimLowLbl.Size = new Size(114, 13);
            this.TLimLowLbl.TabIndex = 20;
            this.TLimLowLbl.Text = "Min Temperature Limit:";
            // 
            // TLimHighLbl
            // 
            this.TLimHighLbl.AutoSize = true;
            this.TLimHighLbl.Location = new Point(170, 47);
            this.TLimHighLbl.Name = "TLimHighLbl";
            this.TLimHighLbl.Size = new Size(117, 13);
            this.TLimHighLbl.TabIndex = 14;
            this.TLimHighLbl.Text = "Max Temperature Limit:";
            // 
            // SetVLbl
            // 
            this.SetVLbl.AutoSize = true;
            this.SetVLbl.Location = new Point(6, 22);
            this.SetVLbl.Name = "SetVLbl";
            this.SetVLbl.Size = new Size(49, 13);
            this.SetVLbl.TabIndex = 8;
            this.SetVLbl.Text = "Setpoint:";
            // 
            // MonitorGrp
            // 
            this.MonitorGrp.Controls.Add(this.SetTMonUnits);
            this.MonitorGrp.Controls.Add(this.SetTMonLbl);
            this.MonitorGrp.Controls.Add(this.SetVMonUnits);
            this.MonitorGrp.Controls.Add(this.SetVMonLbl);
            this.MonitorGrp.Controls.Add(this.SetTMonTxt);
            this.MonitorGrp.Controls.Add(this.SetVMonTxt);
            this.MonitorGrp.Controls.Add(this.ActTMonUnits);
            this.MonitorGrp.Controls.Add(this.ActTMonLbl);
            this.MonitorGrp.Controls.Add(this.ActVMonUnits);
            this.MonitorGrp.Controls.Add(this.ActVMonLbl);
            this.MonitorGrp.Controls.Add(this.ActTMonTxt);
            this.MonitorGrp.Controls.Add(this.ActVMonTxt);
            this.MonitorGrp.Location = new Point(0, 249);
            this.MonitorGrp.Name = "MonitorGrp";
            this.MonitorGrp.Size = new Size(507, 79);
            this.MonitorGrp.TabIndex = 0;
            this.MonitorGrp.TabStop = false;
            this.MonitorGrp.Text = "Monitors";
            // 
            // SetTMonUnits
            // 
            this.SetTMonUnits.AutoSize = true;
            this.SetTMonUnits.Location = new Point(305, 49);
            this.SetTMonUnits.Margin = new Padding(0, 0, 3, 0);
            this.SetTMonUnits.Name = "SetTMonUnits";
            this.SetTMonUnits.Size = new Size(18, 13);
            this.SetTMonUnits.TabIndex = 17;
            this.SetTMonUnits.Text = "°C";
            // 
            // SetTMonLbl
            // 
            this.SetTMonLbl.AutoSize = true;
            this.SetTMonLbl.Location = new Point(212, 49);
            this.SetTMonLbl.Name = "SetTMonLbl";
            this.SetTMonLbl.Size = new Size(19, 13);
            this.SetTMonLbl.TabIndex = 16;
            this.SetTMonLbl.Text = "=>";
            // 
            // SetVMonUnits
            // 
            this.SetVMonUnits.AutoSize = true;
            this.SetVMonUnits.Location = new Point(192, 49);
            this.SetVMonUnits.Margin = new Padding(0, 0, 3, 0);
            this.SetVMonUnits.Name = "SetVMonUnits";
            this.SetVMonUnits.Size = new Size(14, 13);
            this.SetVMonUnits.TabIndex = 15;
            this.SetVMonUnits.Text = "V";
            // 
            // SetVMonLbl
            // 
            this.SetVMonLbl.AutoSize = true;
            this.SetVMonLbl.Location = new Point(6, 49);
            this.SetVMonLbl.Name = "SetVMonLbl";
            this.SetVMonLbl.Size = new Size(112, 13);
            this.SetVMonLbl.TabIndex = 14;
            this.SetVMonLbl.Text = "Setpoint Temperature:";
            // 
            // SetTMonTxt
            // 
            this.SetTMonTxt.Location = new Point(237, 46);
            this.SetTMonTxt.Name = "SetTMonTxt";
            this.SetTMonTxt.ReadOnly = true;
            this.SetTMonTxt.Size = new Size(65, 20);
            this.SetTMonTxt.TabIndex = 13;
            this.SetTMonTxt.TextAlign = HorizontalAlignment.Right;
            // 
            // SetVMonTxt
            // 
            this.SetVMonTxt.Location = new Point(124, 46);
            this.SetVMonTxt.Name = "SetVMonTxt";
            this.SetVMonTxt.ReadOnly = true;
            this.SetVMonTxt.Size = new Size(65, 20);
            this.SetVMonTxt.TabIndex = 12;
            this.SetVMonTxt.TextAlign = HorizontalAlignment.Right;
            // 
            // ActTMonUnits
            // 
            this.ActTMonUnits.AutoSize = true;
            this.ActTMonUnits.Location = new Point(305, 23);
            this.ActTMonUnits.Margin = new Padding(0, 0, 3, 0);
            this.ActTMonUnits.Name = "ActTMonUnits";
            this.ActTMonUnits.Size = new Size(18, 13);
            this.ActTMonUnits.TabIndex = 5;
            this.ActTMonUnits.Text = "°C";
            // 
            // ActTMonLbl
            // 
            this.ActTMonLbl.AutoSize = true;
            this.ActTMonLbl.Location = new Point(212, 23);
            this.ActTMonLbl.Name = "ActTMonLbl";
            this.ActTMonLbl.Size = new Size(19, 13);
            this.ActTMonLbl.TabIndex = 4;
            this.ActTMonLbl.Text = "=>";
            // 
            // ActVMonUnits
            // 
            this.ActVMonUnits.AutoSize = true;
            this.ActVMonUnits.Location = new Point(192, 23);
            this.ActVMonUnits.Margin = new Padding(0, 0, 3, 0);
            this.ActVMonUnits.Name = "ActVMonUnits";
            this.ActVMonUnits.Size = new Size(14, 13);
            this.ActVMonUnits.TabIndex = 3;
            this.ActVMonUnits.Text = "V";
            // 
            // ActVMonLbl
            // 
            this.ActVMonLbl.AutoSize = true;
            this.ActVMonLbl.Location = new Point(6, 23);
            this.ActVMonLbl.Name = "ActVMonLbl";
            this.ActVMonLbl.Size = new Size(103, 13);
            this.ActVMonLbl.TabIndex = 2;
            this.ActVMonLbl.Text = "Actual Temperature:";
            // 
            // ActTMonTxt
            // 
            this.ActTMonTxt.Location = new Point(237, 20);
            this.ActTMonTxt.Name = "ActTMonTxt";
            this.ActTMonTxt.ReadOnly = true;
            this.ActTMonTxt.Size = new Size(65, 20);
            this.ActTMonTxt.TabIndex = 1;
            this.ActTMonTxt.TextAlign = HorizontalAlignment.Right;
            // 
            // ActVMonTxt
            // 
            this.ActVMonTxt.Location = new Point(124, 20);
            this.ActVMonTxt.Name = "ActVMonTxt";
            this.ActVMonTxt.ReadOnly = true;
            this.ActVMonTxt.Size = new Size(65, 20);
            this.ActVMonTxt.TabIndex = 0;
            this.ActVMonTxt.TextAlign = HorizontalAlignment.Right;
            // 
            // PTC10KCtl
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.MonitorGrp);
            this.Controls.Add(this.ControlGrp);
            this.Controls.Add(this.StatusGrp);
            this.Margin = new Padding(0);
            this.Name = "PTC10KCtl";
            this.Size = new Size(507, 328);
            this.StatusGrp.ResumeLayout(false);
            this.StatusGrp.PerformLayout();
            this.EnableSrcGrp.ResumeLayout(false);
            this.EnableSrcGrp.PerformLayout();
            this.SetSrcGrp.ResumeLayout(false);
            this.SetSrcGrp.PerformLayout();
            this.SensorGrp.ResumeLayout(false);
            this.ControlGrp.ResumeLayout(false);
            this.ControlGrp.PerformLayout();
            this.MonitorGrp.ResumeLayout(false);
            this.MonitorGrp.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
