/*
 * A WinForms panel that shows one temperature-control module's settings and monitor values and
 * writes every change back to that module. ApplyConfig loads a saved configuration: it rebuilds
 * the sensor list, chooses a sensor, switches calibration through UIUseCal, selects the setpoint
 * source, and pushes the setpoint and both limits to the inputs and the module. UIUseCal is the
 * hub. It sets the calibration flag on the module and on all three inputs, re-expresses the limits
 * in the new unit, and redoes the visibility of the controls that depend on the source. The
 * InputChanged handlers copy edits straight to the module, and the host calls UpdateMonitors to
 * refresh the read-only boxes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Fenlerio.UsbKit {
    /// <summary>
    /// Panel bound to one LDTCxx20TC module. Each edit is written to the module straight away, in
    /// temperature when calibration is on and in volts otherwise.
    /// </summary>
    public class LDTCxx20TCCtl : UserControl {
        /// <summary>
        /// Always the first combo entry after a successful refresh; selecting it turns calibration
        /// off, and IsSensorCalSelected compares against it.
        /// </summary>
        private const string SENSOR_NOCAL = "(None)";
        /// <summary>
        /// Used both as the inputs' precision and as the "N3" monitor format, so 12.3456 shows as
        /// "12.346" and 1234.5 shows with a group separator as "1,234.500" under an English
        /// culture.
        /// </summary>
        private const int DISPLAY_PRECISION = 3;
        private LDTCxx20TC Module;

        private IContainer components;
        private GroupBox StatusGrp;
        private GroupBox SensorGrp;
        private Label SensorCalLbl;
        private ComboBox SensorCmb;
        private Button EditCalBtn;
        private Button NewCalBtn;
        private GroupBox SetSrcGrp;
        private RadioButton SetExtRad;
        private RadioButton SetIntRad;
        private GroupBox ControlGrp;
        private Label SetVLbl;
        private Label TLimHighLbl;
        private Label TLimLowLbl;
        private LDTCTempInput SetpointInp;
        private LDTCTempInput TLimHighInp;
        private LDTCTempInput TLimLowInp;
        private GroupBox MonitorGrp;
        private Label ActVMonLbl;
        private TextBox ActVMonTxt;
        private Label ActVMonUnits;
        private Label ActTMonLbl;
        private TextBox ActTMonTxt;
        private Label ActTMonUnits;
        private Label SetVMonLbl;
        private TextBox SetVMonTxt;
        private Label SetVMonUnits;
        private Label SetTMonLbl;
        private TextBox SetTMonTxt;
        private Label SetTMonUnits;

        /// <summary>
        /// InitializeComponent must run first because it creates the inputs, which then get the
        /// module and precision before any value is set.
        /// </summary>
        public LDTCxx20TCCtl(LDTCxx20TC ParentModule) {
            this.InitializeComponent();
            this.Module = ParentModule;
            this.SetpointInp.Module = this.Module;
            this.TLimHighInp.Module = this.Module;
            this.TLimLowInp.Module = this.Module;
            this.SetpointInp.Precision = DISPLAY_PRECISION;
            this.TLimHighInp.Precision = DISPLAY_PRECISION;
            this.TLimLowInp.Precision = DISPLAY_PRECISION;
        }

        public void ApplyConfig(LDTC_TCConfig Config) {
            // A configured sensor that is not in the current list falls back to "(None)".
            this.UIUpdateSensorList();
            // Calibration is used only if the config asks for it and its sensor name is still in
            // the refreshed list.
            bool UseCal = (Config.UseCalibration && this.SensorCmb.Items.Contains(Config.Sensor));
            // Changing the selection raises SelectedIndexChanged, which runs UIUseCal from the
            // combo text. The explicit call below covers the case where the selection did not
            // change.
            this.SensorCmb.SelectedItem = UseCal ? Config.Sensor : SENSOR_NOCAL;
            this.UIUseCal(UseCal);

            // Checking a radio button raises its CheckedChanged handler, which stores the source
            // on the module and re-lays out the setpoint controls.
            if (Config.SetSource == LDTC_TCConfig.LDTCSourceEnum.Internal) {
                this.SetIntRad.Checked = true;
            } else {
                this.SetExtRad.Checked = true;
            }

            // The same stored number is read as a temperature or as volts, depending on UseCal,
            // and is written to the module unchanged.
            this.UISet(this.SetpointInp, UseCal, Config.Setpoint);
            this.Module.Setpoint = Config.Setpoint;
            this.UISet(this.TLimHighInp, UseCal, Config.TLimHigh);
            this.Module.TempLimitHigh = Config.TLimHigh;
            this.UISet(this.TLimLowInp, UseCal, Config.TLimLow);
            this.Module.TempLimitLow = Config.TLimLow;
        }

        /// <summary>
        /// The volt monitors are always refreshed. The temperature boxes are written only under
        /// calibration; otherwise they stay hidden and keep their last text.
        /// </summary>
        public void UpdateMonitors() {
            string Format = "N" + DISPLAY_PRECISION;
            this.ActVMonTxt.Text = this.Module.ActTMonV.ToString(Format);
            this.SetVMonTxt.Text = this.Module.SetTMonV.ToString(Format);
            if (this.Module.UseCalibration) {
                this.ActTMonTxt.Text = this.Module.ActTMonT.ToString(Format);
                this.SetTMonTxt.Text = this.Module.SetTMonT.ToString(Format);
            }
        }

        #region User Interface
        private void UISet(LDTCTempInput Input, bool Cal, double Value) {
            if (Cal) {
                Input.Temperature = Value;
            } else {
                Input.Voltage = Value;
            }
        }

        /// <summary>
        /// The text is empty when nothing is selected, for example after a failed refresh on an
        /// empty list.
        /// </summary>
        private bool IsSensorCalSelected {
            get { return !string.IsNullOrEmpty(this.SensorCmb.Text) && this.SensorCmb.Text != SENSOR_NOCAL; }
        }

        private void SensorCmb_SelectedIndexChanged(object sender, EventArgs e) {
            this.UIUseCal(this.IsSensorCalSelected);
        }

        private void SensorCmb_DropDown(object sender, EventArgs e) {
            this.UIUpdateSensorList();
        }

        /// <summary>
        /// On failure the old items and selection are left as they were. On success the previous
        /// selection is put back by name.
        /// </summary>
        private void UIUpdateSensorList() {
            List<TempSensor> Sensors = new List<TempSensor>();
            string selected = (string)this.SensorCmb.SelectedItem;
            if (!this.Module.GetSensorList(Sensors)) {
                MessageBox.Show("Unable to retrieve sensor list.", "Enumeration Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            this.SensorCmb.Items.Clear();
            this.SensorCmb.Items.Add(SENSOR_NOCAL);
            foreach (TempSensor Sensor in Sensors) {
                this.SensorCmb.Items.Add(Sensor.Name);
            }
            this.SensorCmb.SelectedItem = selected;
        }

        private void UIUseCal(bool Cal) {
            // The limits are converted under the settings in force on entry, then shown in the
            // new unit.
            double hi = this.Module.FromTemp(this.Module.TempLimitHigh);
            double lo = this.Module.FromTemp(this.Module.TempLimitLow);
            // The sensor name is set before the flag, and both are set before ToTemp is called
            // below, so the limits are re-expressed under the new sensor and mode.
            if (Cal) {
                this.Module.TempSensor = this.SensorCmb.Text;
            }
            this.Module.UseCalibration = Cal;
            this.SetpointInp.UseCalibration = Cal;
            this.TLimHighInp.UseCalibration = Cal;
            this.TLimLowInp.UseCalibration = Cal;

            double t1 = this.Module.ToTemp(lo);
            double t2 = this.Module.ToTemp(hi);
            // Min and Max keep low below high even if the conversion reverses their order. For
            // example, t1 = 40 and t2 = 10 give low 10 and high 40.
            this.UISet(this.TLimLowInp, Cal, Math.Min(t1, t2));
            this.UISet(this.TLimHighInp, Cal, Math.Max(t1, t2));

            this.EditCalBtn.Visible = Cal;
            this.ActTMonLbl.Visible = Cal;
            this.ActTMonTxt.Visible = Cal;
            this.ActTMonUnits.Visible = Cal;
            // Called again because the visibility of the set-temperature monitor depends on the
            // calibration flag that was just changed.
            this.UISetpointExt(this.Module.SetSource == LDTC_TCConfig.LDTCSourceEnum.External);
        }

        /// <summary>
        /// Switching radios raises CheckedChanged on both buttons; only the one that became checked
        /// acts.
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

        private void UISetpointExt(bool State) {
            this.Module.SetSource = State ? LDTC_TCConfig.LDTCSourceEnum.External : LDTC_TCConfig.LDTCSourceEnum.Internal;
            // The setpoint input shows for the external source, the set monitor for the internal one.
            this.SetVLbl.Visible = State;
            this.SetpointInp.Visible = State;
            this.SetVMonLbl.Visible = !State;
            this.SetVMonTxt.Visible = !State;
            this.SetVMonUnits.Visible = !State;
            // The temperature monitor shows only for the internal source with calibration on. The
            // external source, or calibration off, hides it.
            bool ShowT = !State && this.Module.UseCalibration;
            this.SetTMonLbl.Visible = ShowT;
            this.SetTMonTxt.Visible = ShowT;
            this.SetTMonUnits.Visible = ShowT;
        }

        /// <summary>
        /// The edited profile is saved back to the file it was loaded from. The list is refreshed
        /// and calibration is reapplied even if saving failed, since the name or the conversion may
        /// have changed.
        /// </summary>
        private void EditCalBtn_Click(object sender, EventArgs e) {
            TempSensor Sensor = this.Module.GetActiveSensor();
            if (Sensor.ShowEditor(this) == DialogResult.OK) {
                if (!Sensor.SaveFile(Sensor.PathLoadedFrom)) {
                    MessageBox.Show(this, "Unable to save the configuration profile to the specified location.",
                        "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                this.UIUpdateSensorList();
                this.UIUseCal(this.IsSensorCalSelected);
            }
        }

        private void NewCalBtn_Click(object sender, EventArgs e) {
            TempSensor Sensor = new TempSensor();
            SaveFileDialog Save = new SaveFileDialog();
            Save.AddExtension = true;
            Save.DefaultExt = TempSensor.DefaultExtension;
            Save.InitialDirectory = TempSensor.DefaultSensorFolder;
            // Builds the "description (*ext)|*ext" pair that the dialog needs to filter and append
            // the extension.
            Save.Filter = string.Format("{0} (*{1})|*{1}", TempSensor.FileTypeDescription, TempSensor.DefaultExtension);
            Save.OverwritePrompt = true;
            Save.Title = "Save Sensor Profile";
            // Cancelling the editor skips the save dialog entirely.
            if (Sensor.ShowEditor(this) == DialogResult.OK) {
                // Asks again until the file is written; cancelling drops the new profile.
                do {
                    if (Save.ShowDialog(this) != DialogResult.OK) {
                        return;
                    }
                } while (!Sensor.SaveFile(Save.FileName));
                this.UIUpdateSensorList();
                this.UIUseCal(this.IsSensorCalSelected);
            }
        }

        /// <summary>
        /// The value is read in the unit that matches the module's current calibration flag, the
        /// same rule UIUseCal applies to the inputs.
        /// </summary>
        private void SetpointInp_InputChanged(object Sender) {
            this.Module.Setpoint = this.Module.UseCalibration ? this.SetpointInp.Temperature : this.SetpointInp.Voltage;
        }

        private void TLimHighInp_InputChanged(object Sender) {
            this.Module.TempLimitHigh = this.Module.UseCalibration ? this.TLimHighInp.Temperature : this.TLimHighInp.Voltage;
        }

        private void TLimLowInp_InputChanged(object Sender) {
            this.Module.TempLimitLow = this.Module.UseCalibration ? this.TLimLowInp.Temperature : this.TLimLowInp.Voltage;
        }
        #endregion

        #region Component Designer generated code
        protected override void Dispose(bool disposing) {
            if (disposing && (this.components != null)) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Auto-sized label at a fixed position; used for field labels and for the unit and "=&gt;"
        /// markers.
        /// </summary>
        private Label NewLabel(string Text, int X, int Y) {
            Label Lbl = new Label();
            Lbl.AutoSize = true;
            Lbl.Location = new Point(X, Y);
            Lbl.Text = Text;
            return Lbl;
        }

        /// <summary>
        /// Read-only, right-aligned box shared by all four monitor displays.
        /// </summary>
        private TextBox NewMonitor(int X, int Y) {
            TextBox Txt = new TextBox();
            Txt.Location = new Point(X, Y);
            Txt.ReadOnly = true;
            Txt.Size = new Size(65, 20);
            Txt.TextAlign = HorizontalAlignment.Right;
            return Txt;
        }

        /// <summary>
        /// The handler is attached at creation, while Module is still unset; the constructor
        /// assigns it afterwards.
        /// </summary>
        private LDTCTempInput NewInput(int X, int Y, WEIInputEvent Handler) {
            LDTCTempInput Inp = new LDTCTempInput();
            Inp.Location = new Point(X, Y);
            Inp.Size = new Size(208, 20);
            Inp.InputChanged += Handler;
            return Inp;
        }

        /// <summary>
        /// Builds three groups stacked at y = 0, 147 and 249. Module is still null while this runs,
        /// so nothing here may set a value that raises one of the handlers.
        /// </summary>
        private void InitializeComponent() {
            this.SuspendLayout();
            // Sensor calibration
            this.SensorCalLbl = new Label();
            this.SensorCalLbl.Location = new Point(6, 21);
            this.SensorCalLbl.Size = new Size(156, 38);
            this.SensorCalLbl.Text = "Specify a calibration profile to use for converting temps.";
            this.SensorCmb = new ComboBox();
            this.SensorCmb.DropDownStyle = ComboBoxStyle.DropDownList;
            this.SensorCmb.Location = new Point(6, 65);
            this.SensorCmb.Size = new Size(156, 21);
            this.SensorCmb.DropDown += new EventHandler(this.SensorCmb_DropDown);
            this.SensorCmb.SelectedIndexChanged += new EventHandler(this.SensorCmb_SelectedIndexChanged);
            this.EditCalBtn = new Button();
            this.EditCalBtn.Location = new Point(6, 89);
            this.EditCalBtn.Size = new Size(75, 23);
            this.EditCalBtn.Text = "Edit...";
            this.EditCalBtn.Click += new EventHandler(this.EditCalBtn_Click);
            this.NewCalBtn = new Button();
            this.NewCalBtn.Location = new Point(87, 89);
            this.NewCalBtn.Size = new Size(75, 23);
            this.NewCalBtn.Text = "New...";
            this.NewCalBtn.Click += new EventHandler(this.NewCalBtn_Click);
            this.SensorGrp = new GroupBox();
            this.SensorGrp.Location = new Point(6, 19);
            this.SensorGrp.Size = new Size(168, 116);
            this.SensorGrp.Text = "Sensor Calibration";
            this.SensorGrp.Controls.AddRange(new Control[] { this.SensorCalLbl, this.SensorCmb, this.EditCalBtn, this.NewCalBtn });
            // Setpoint source
            this.SetExtRad = new RadioButton();
            this.SetExtRad.AutoSize = true;
            this.SetExtRad.Location = new Point(5, 19);
            this.SetExtRad.Text = "External Voltage Source";
            this.SetExtRad.CheckedChanged += new EventHandler(this.SetExtRad_CheckedChanged);
            this.SetIntRad = new RadioButton();
            this.SetIntRad.AutoSize = true;
            this.SetIntRad.Location = new Point(5, 42);
            this.SetIntRad.Text = "Internal Voltage Source";
            this.SetIntRad.CheckedChanged += new EventHandler(this.SetIntRad_CheckedChanged);
            this.SetSrcGrp = new GroupBox();
            this.SetSrcGrp.Location = new Point(180, 19);
            this.SetSrcGrp.Size = new Size(158, 68);
            this.SetSrcGrp.Text = "Setpoint Source Jumper";
            this.SetSrcGrp.Controls.AddRange(new Control[] { this.SetExtRad, this.SetIntRad });
            this.StatusGrp = new GroupBox();
            this.StatusGrp.Location = new Point(0, 0);
            this.StatusGrp.Size = new Size(507, 141);
            this.StatusGrp.Text = "Hardware Status";
            this.StatusGrp.Controls.AddRange(new Control[] { this.SensorGrp, this.SetSrcGrp });
            // Computer controlled settings
            this.SetVLbl = this.NewLabel("Setpoint:", 6, 22);
            this.TLimHighLbl = this.NewLabel("Max Temperature Limit:", 170, 47);
            this.TLimLowLbl = this.NewLabel("Min Temperature Limit:", 173, 73);
            this.SetpointInp = this.NewInput(61, 19, new WEIInputEvent(this.SetpointInp_InputChanged));
            this.TLimHighInp = this.NewInput(293, 44, new WEIInputEvent(this.TLimHighInp_InputChanged));
            this.TLimLowInp = this.NewInput(293, 70, new WEIInputEvent(this.TLimLowInp_InputChanged));
            this.ControlGrp = new GroupBox();
            this.ControlGrp.Location = new Point(0, 147);
            this.ControlGrp.Size = new Size(507, 96);
            this.ControlGrp.Text = "Computer Controlled Settings";
            this.ControlGrp.Controls.AddRange(new Control[] { this.SetVLbl, this.TLimHighLbl, this.TLimLowLbl,
                this.SetpointInp, this.TLimHighInp, this.TLimLowInp });
            // Monitors
            this.ActVMonLbl = this.NewLabel("Actual Temperature:", 6, 23);
            this.ActVMonTxt = this.NewMonitor(124, 20);
            this.ActVMonUnits = this.NewLabel("V", 192, 23);
            this.ActTMonLbl = this.NewLabel("=>", 212, 23);
            this.ActTMonTxt = this.NewMonitor(237, 20);
            this.ActTMonUnits = this.NewLabel("°C", 305, 23);
            this.SetVMonLbl = this.NewLabel("Setpoint Temperature:", 6, 49);
            this.SetVMonTxt = this.NewMonitor(124, 46);
            this.SetVMonUnits = this.NewLabel("V", 192, 49);
            this.SetTMonLbl = this.NewLabel("=>", 212, 49);
            this.SetTMonTxt = this.NewMonitor(237, 46);
            this.SetTMonUnits = this.NewLabel("°C", 305, 49);
            this.MonitorGrp = new GroupBox();
            this.MonitorGrp.Location = new Point(0, 249);
            this.MonitorGrp.Size = new Size(507, 79);
            this.MonitorGrp.Text = "Monitors";
            this.MonitorGrp.Controls.AddRange(new Control[] { this.ActVMonLbl, this.ActVMonTxt, this.ActVMonUnits,
                this.ActTMonLbl, this.ActTMonTxt, this.ActTMonUnits, this.SetVMonLbl, this.SetVMonTxt,
                this.SetVMonUnits, this.SetTMonLbl, this.SetTMonTxt, this.SetTMonUnits });
            // LDTCxx20TCCtl
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.AddRange(new Control[] { this.MonitorGrp, this.ControlGrp, this.StatusGrp });
            this.Margin = new Padding(0);
            this.Name = "LDTCxx20TCCtl";
            this.Size = new Size(DeviceView.CONTROL_WIDTH, DeviceView.CONTROL_HEIGHT);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
