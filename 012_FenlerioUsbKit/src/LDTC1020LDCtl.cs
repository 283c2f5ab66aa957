using System;
using System.Windows.Forms;

namespace Fenlerio.UsbKit {
    public partial class LDTC1020LDCtl : UserControl {
        /// <summary>
        /// All reads and writes go through this module, so it must be set before any event fires.
        /// </summary>
        public LDTC1020LD ParentModule;

        private string FORMAT_POWER = "N2";
        private string FORMAT_CURRENT = "N3";

        /// <summary>
        /// KeyPress carries no KeyCode, so each box's last KeyDown args are kept here for its
        /// KeyPress handler to read.
        /// </summary>
        private KeyEventArgs keaSet;
        private KeyEventArgs keaTrimpot;
        private KeyEventArgs keaPDXfer;

        private bool m_bUpdateFromScroll = false;

        public LDTC1020LDCtl(LDTC1020LD PMod) {
            InitializeComponent();
            this.ParentModule = PMod;
        }

        private void LDTC1020LDCtl_Load(object sender, EventArgs e) {
            // Photodiode range and optional inputs are hidden, although ApplyConfig still sets the
            // range buttons.
            PDRangeGrp.Visible = false;
            OptionalInputGrp.Visible = false;
        }

        //Update the readbacks with the current values.  Can be called following a period of time or can
        //be called after every parameter is changed.
        public void UpdateMonitors() {
            IMonTxt.Text = UIDisplayFromLDI(ParentModule.Imon).ToString(FORMAT_CURRENT);
            PMonTxt.Text = UIDisplayFromPDI(ParentModule.Pmon).ToString(FORMAT_POWER);
            PMonPwrTxt.Text = ParentModule.PDPower.ToString(FORMAT_POWER);

            // When the temperature limit is not ignored and the module reports the interlock while
            // enabled, unchecking the box also runs EnableChk_CheckedChanged, which disables the
            // module output.
            if (!ParentModule.IgnoreTempLimit && ParentModule.Interlock && ParentModule.Enable) {
                EnableChk.Checked = false;
            }
        }

        public void ApplyConfig(LDTC_LDConfig Config) {
            // Config format strings replace the defaults for every later readback.
            FORMAT_CURRENT = Config.FormatLD;
            FORMAT_POWER = Config.FormatPD;

            (Config.Range == LDTC_LDConfig.PDRangeEnum.RangeHigh ? this.PDRngHighRad : this.PDRngLowRad).Checked = true;

            (Config.Mode == LDTC_LDConfig.FBModeEnum.Current ? this.CCRad : this.CPRad).Checked = true;

            this.PDXferTxt.Text = Config.PDTransferFunction.ToString();
            // The module is written directly, so no range check or error box runs here.
            this.ParentModule.PDTransferFunction = Config.PDTransferFunction;

            this.PowerChk.Checked = Config.EnablePDConversion;
            // Setting Checked to its current value raises no CheckedChanged, so the handler is
            // called directly to push the value to the module and refresh visibility.
            this.PowerChk_CheckedChanged(null, null);

            // The trimpot is applied first because the setpoint bar and its lower bound are
            // measured from it.
            UITrimpot = Config.Trimpot;
            UISetpoint = Config.Setpoint;

            this.EnableChk.Checked = Config.Enabled;
            // Called directly for the same reason, so the module Enable always matches the config.
            this.EnableChk_CheckedChanged(null, null);

            (Config.IgnoreTempLimit ? this.InterlockNoRad : this.InterlockYesRad).Checked = true;
        }

        //Checks if the input from a textbox control is numeric and if it is within a specified range
        //The bounds are inclusive
        private bool IsInputNumeric(TextBox Sender, double min, double max, ref double num) {
            double temp = 0;

            if (!double.TryParse(Sender.Text, out temp)) {
                return false;
            }
            else if (temp < min) {
                // Num too low
                return false;
            }
            else if (temp > max) {
                // Num too high
                return false;
            }
            else {
                num = temp;
                return true;
            }
        }

        /// <summary>
        /// Returns true only when Enter is pressed with a number within min..max inclusive, and
        /// only then updates buffer. Escape or bad input rewrites the box from buffer in N3.
        /// </summary>
        private bool DoWeAccept(TextBox sender, KeyPressEventArgs kpe, KeyEventArgs ke, double min, double max, ref double buffer) {
            double x = buffer;

            bool bChanged = false;
            bool bRestore = false;
            // Enter and Escape are swallowed so they never reach the text box; any other key is
            // passed through for normal typing.
            kpe.Handled = true;

            //We want to attempt to get a valid # from the user if they press enter
            if (ke.KeyCode == Keys.Enter || ke.KeyCode == Keys.Return) {
                if (IsInputNumeric(sender, min, max, ref x)) {
                    buffer = x;
                    bChanged = true;
                }
                else {
                    bRestore = true;
                }
            }
            else if (ke.KeyCode == Keys.Escape) {
                bRestore = true;
            }
            else {
                kpe.Handled = false;
            }

            if (bRestore) {
                sender.Text = buffer.ToString("N3");
            }
            return bChanged;
        }

        //Evil getter and setter for the UI to access the parent's parameters.
        //Also performs input checking.
        private double UITrimpot {
            get {
                return this.ParentModule.Trimpot;
            }
            set {
                // This starts as the value the module already holds, so a rejected value leaves
                // the display showing the old setting.
                double stored = UITrimpot;

                //We don't make the actual step if someone tries to put in a crazy value
                try {
                    this.ParentModule.Trimpot = value;
                    stored = value;
                }
                catch {
                    string s = string.Format("Invalid trimpot value specified.");
                    MessageBox.Show(this, s, "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                string output = UIDisplayFromSet(stored).ToString();
                SetTrimpotTxt.Text = output;
                // The trimpot is the minimum of the setpoint bar, so the (Min) label mirrors it.
                SetMinLbl.Text = output;

                // Re-running the setpoint setter recomputes the setpoint text and bar position,
                // because the trimpot is the lower end of the bar.
                this.UISetpoint = this.UISetpoint;

                TrimpotPwrTxt.Text = (value * this.ParentModule.PDTransferFunction).ToString();
            }
        }

        private double UISetpoint {
            get {
                return this.ParentModule.Setpoint;
            }
            set {
                double stored = UISetpoint;
                try {
                    this.ParentModule.Setpoint = value;
                    stored = value;
                }
                catch {
                    string s = "Invalid set point value specified.";
                    MessageBox.Show(this, s, "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                SetPwrTxt.Text = (value * this.ParentModule.PDTransferFunction).ToString();

                // When MaxSetpoint equals the trimpot the range is empty and the ratio below would
                // divide by zero, so the bar is pinned to its minimum and the text shows the
                // trimpot.
                if (this.ParentModule.MaxSetpoint == UITrimpot) {
                    SetBar.Value = SetBar.Minimum;
                    this.SetTxt.Text = UIDisplayFromSet(UITrimpot).ToString();
                }
                else {
                    string s = UIDisplayFromSet(stored).ToString();
                    this.SetTxt.Text = s;
                    if (!m_bUpdateFromScroll) {
                        double barRange = SetBar.Maximum - SetBar.Minimum;
                        // For example, trimpot 0.02, MaxSetpoint 0.1 and value 0.06 give rat =
                        // 0.04 / 0.08 = 0.5, so the bar sits at 50 of 0..100.
                        double rat = (stored - UITrimpot) / (this.ParentModule.MaxSetpoint - UITrimpot);
                        SetBar.Value = Math.Min(SetBar.Maximum, Math.Max(SetBar.Minimum, (int)Math.Round(SetBar.Minimum + rat * barRange)));
                    }
                }
            }
        }

        private double UIPDXfer {
            get {
                return ParentModule.PDTransferFunction;
            }
            set {
                string stored = UIPDXfer.ToString();
                try {
                    this.ParentModule.PDTransferFunction = value;
                    stored = value.ToString();
                }
                catch {
                    string s = "Invalid PD transfer function specified.";
                    MessageBox.Show(this, s, "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                this.PDXferTxt.Text = stored;
            }
        }

        private double UIPDIFromDisplay(double src) {
            // Display µA to amps: 250 µA gives 0.00025.
            return ((double)src) / 1e+6;
        }

        private double UIDisplayFromPDI(double src) {
            return ((double)src) * 1e+6;
        }

        private double UILDIFromDisplay(double src) {
            // Display mA to amps: 25 mA gives 0.025.
            return ((double)src) / 1000.0;
        }

        private double UIDisplayFromLDI(double src) {
            return ((double)src) * 1000.0;
        }

        //These two functions translate between setpoint and display depending on whether we are in power or
        //current mode.
        private double UISetFromDisplay(double src) {
            switch (ParentModule.Mode) {
                case LDTC_LDConfig.FBModeEnum.Current:
                    return UILDIFromDisplay(src);
                default:
                    return UIPDIFromDisplay(src);
            }
        }

        private double UIDisplayFromSet(double src) {
            switch (ParentModule.Mode) {
                case LDTC_LDConfig.FBModeEnum.Current:
                    return UIDisplayFromLDI(src);
                default:
                    return UIDisplayFromPDI(src);
            }
        }

        //These two functions simply return the proper units for setpoint depending on the operating mode
        private string UIUnitsLDI {
            get {
                return "mA";
            }
        }

        private string UIUnitsPDI {
            get {
                return "µA";
            }
        }

        private string UISetUnits {
            get {
                switch (ParentModule.Mode) {
                    case LDTC_LDConfig.FBModeEnum.Current:
                        return UIUnitsLDI;
                    default:
                        return UIUnitsPDI;
                }
            }
        }

        private void UISetUnitsByMode() {
            string s = this.UISetUnits;

            SetUnits.Text = s;
            SetTrimpotUnits.Text = s;
        }

        //When we switch modes we need to modify the current power readbacks appropriately
        private void UISetPowerControlState() {
            bool vis = PowerChk.Checked;
            // Trimpot and setpoint power equivalents only make sense in power mode with conversion
            // on; the monitor power is shown whenever conversion is on.
            bool max = vis && (ParentModule.Mode == LDTC_LDConfig.FBModeEnum.Power);

            TrimpotPwrLbl.Visible = max;
            TrimpotPwrTxt.Visible = max;
            TrimpotPwrUnits.Visible = max;

            SetPwrLbl.Visible = max;
            SetPwrTxt.Visible = max;
            SetPwrUnits.Visible = max;

            PMonPwrLbl.Visible = vis;
            PMonPwrTxt.Visible = vis;
            PMonPwrUnits.Visible = vis;
        }

        //Event sinks for the GUI items on the LDTC LD Control
        private void CCRad_CheckedChanged(object sender, EventArgs e) {
            if (CCRad.Checked) {
                //Remember where trimpot and setpoint sit relative to the available range
                double trimRatio = this.UITrimpot / this.ParentModule.MaxSetpoint;
                double setRatio = (this.UISetpoint - this.UITrimpot) / (this.ParentModule.MaxSetpoint - this.UITrimpot);
                // This is 0/0 when setpoint, trimpot and MaxSetpoint all coincide; the setpoint
                // then falls back to the trimpot.
                if (double.IsNaN(setRatio)) {
                    setRatio = 0;
                }

                //So the UI is selecting this mode, tell the parent module to change as well
                this.ParentModule.Mode = LDTC_LDConfig.FBModeEnum.Current;

                //Change references depending on what value is displayed (ldi, pdi)
                this.UISetUnitsByMode();

                //These two will update the setpoint bar
                this.UITrimpot = trimRatio * this.ParentModule.MaxSetpoint;
                this.UISetpoint = this.UITrimpot + setRatio * (this.ParentModule.MaxSetpoint - this.UITrimpot);

                //Update the max display readback
                this.SetMaxLbl.Text = this.UIDisplayFromSet(this.ParentModule.MaxSetpoint).ToString();

                this.UISetPowerControlState();
            }
        }

        private void CPRad_CheckedChanged(object sender, EventArgs e) {
            if (CPRad.Checked) {
                //Remember where trimpot and setpoint sit relative to the available range
                double trimRatio = this.UITrimpot / this.ParentModule.MaxSetpoint;
                double setRatio = (this.UISetpoint - this.UITrimpot) / (this.ParentModule.MaxSetpoint - this.UITrimpot);
                if (double.IsNaN(setRatio)) {
                    setRatio = 0;
                }

                //So the UI is selecting this mode, tell the parent module to change as well
                this.ParentModule.Mode = LDTC_LDConfig.FBModeEnum.Power;

                //Change references depending on what value is displayed (ldi, pdi)
                this.UISetUnitsByMode();

                //These two will effect the scroll bar
                this.UITrimpot = trimRatio * this.ParentModule.MaxSetpoint;
                this.UISetpoint = this.UITrimpot + setRatio * (this.ParentModule.MaxSetpoint - this.UITrimpot);

                //Update the readback for the max setpoint
                this.SetMaxLbl.Text = this.UIDisplayFromSet(this.ParentModule.MaxSetpoint).ToString();

                this.UISetPowerControlState();
            }
        }

        private void PDRngHighRad_CheckedChanged(object sender, EventArgs e) {
            if (PDRngHighRad.Checked) {
                // The ratios are taken before Range is written so the values can be rescaled onto
                // the new MaxSetpoint.
                double trimRatio = this.UITrimpot / this.ParentModule.MaxSetpoint;
                double setRatio = (this.UISetpoint - this.UITrimpot) / (this.ParentModule.MaxSetpoint - this.UITrimpot);

                //So the UI is selecting this mode
                ParentModule.Range = LDTC_LDConfig.PDRangeEnum.RangeHigh;

                //These two will effect the scroll bar
                this.UITrimpot = trimRatio * this.ParentModule.MaxSetpoint;
                this.UISetpoint = this.UITrimpot + setRatio * (this.ParentModule.MaxSetpoint - this.UITrimpot);

                //Update the readback for the max setpoint
                this.SetMaxLbl.Text = this.UIDisplayFromSet(this.ParentModule.MaxSetpoint).ToString();
            }
        }

        private void PDRngLowRad_CheckedChanged(object sender, EventArgs e) {
            if (PDRngLowRad.Checked) {
                double trimRatio = this.UITrimpot / this.ParentModule.MaxSetpoint;
                double setRatio = (this.UISetpoint - this.UITrimpot) / (this.ParentModule.MaxSetpoint - this.UITrimpot);

                //So the UI is selecting this mode
                ParentModule.Range = LDTC_LDConfig.PDRangeEnum.RangeLow;

                //These two will effect the scroll bar
                this.UITrimpot = trimRatio * this.ParentModule.MaxSetpoint;
                this.UISetpoint = this.UITrimpot + setRatio * (this.ParentModule.MaxSetpoint - this.UITrimpot);

                //Update the readback for the max setpoint
                this.SetMaxLbl.Text = this.UIDisplayFromSet(this.ParentModule.MaxSetpoint).ToString();
            }
        }

        private void PowerChk_CheckedChanged(object sender, EventArgs e) {
            UISetPowerControlState();

            this.ParentModule.EnablePDConversion = this.PowerChk.Checked;
        }

        private void EnableChk_CheckedChanged(object sender, EventArgs e) {
            this.ParentModule.Enable = this.EnableChk.Checked;
        }

        private void InterlockYesRad_CheckedChanged(object sender, EventArgs e) {
            if (InterlockYesRad.Checked) {
                // "Yes" means shut down on a temperature fault, so the limit is not ignored.
                ParentModule.IgnoreTempLimit = false;
            }
        }

        private void InterlockNoRad_CheckedChanged(object sender, EventArgs e) {
            if (InterlockNoRad.Checked) {
                ParentModule.IgnoreTempLimit = true;
            }
        }

        private void SetBar_Scroll(object sender, EventArgs e) {
            //Depending on max setpoint and current setpoint,
            //we will scale to our setpoints
            double scBetween = this.ParentModule.MaxSetpoint - UITrimpot;
            double barBetween = SetBar.Maximum - SetBar.Minimum;

            // Raising this flag stops the UISetpoint setter from writing SetBar.Value back while
            // the user drags, which would fight the thumb position.
            m_bUpdateFromScroll = true;
            // The bar spans trimpot to MaxSetpoint. For example, trimpot 0, MaxSetpoint 0.1, bar
            // 0..100 at 40 gives setpoint 0 + 40 * 0.1 / 100 = 0.04.
            UISetpoint = UITrimpot + (SetBar.Value * scBetween) / barBetween;
            m_bUpdateFromScroll = false;
        }

        private void SetTrimpotTxt_KeyDown(object sender, KeyEventArgs e) {
            keaTrimpot = e;
        }

        private void SetTrimpotTxt_KeyPress(object sender, KeyPressEventArgs e) {
            double x = UIDisplayFromSet(UITrimpot);

            // Bounds are in display units (mA or µA by mode): the trimpot may go from 0 up to
            // MaxSetpoint.
            bool ok = this.DoWeAccept((TextBox)sender, e, this.keaTrimpot, 0, UIDisplayFromSet(ParentModule.MaxSetpoint), ref x);

            //Adjust the trimpot when the user tries entering something
            if (ok) {
                this.UITrimpot = this.UISetFromDisplay(x);
            }
        }

        private void SetTrimpotTxt_Leave(object sender, EventArgs e) {
            double x = 0;
            bool good = IsInputNumeric((TextBox)sender, 0, UIDisplayFromSet(ParentModule.MaxSetpoint), ref x);
            // On bad input focus is put back and the text restored to the held value, so the user
            // cannot leave with an invalid entry shown.
            if (!good) {
                this.SetTrimpotTxt.Focus();
                SetTrimpotTxt.Text = UIDisplayFromSet(UITrimpot).ToString();
                return;
            }
            this.UITrimpot = this.UISetFromDisplay(x);
        }

        private void PDXferTxt_KeyDown(object sender, KeyEventArgs e) {
            keaPDXfer = e;
        }

        private void PDXferTxt_KeyPress(object sender, KeyPressEventArgs e) {
            double x = UIPDXfer;
            // The transfer function is limited to 0..1 A/W inclusive.
            bool ok = this.DoWeAccept((TextBox)sender, e, this.keaPDXfer, 0, 1, ref x);

            //Adjust the PD transfer function when the user tries entering something
            if (ok) {
                this.UIPDXfer = x;
            }
        }

        private void PDXferTxt_Leave(object sender, EventArgs e) {
            double x = 0;
            bool good = IsInputNumeric((TextBox)sender, 0, 1, ref x);
            if (!good) {
                this.PDXferTxt.Focus();
                this.PDXferTxt.Text = UIPDXfer.ToString();
                return;
            }
            this.UIPDXfer = x;
        }

        private void SetTxt_KeyDown(object sender, KeyEventArgs e) {
            keaSet = e;
        }
        
        private void SetTxt_KeyPress(object sender, KeyPressEventArgs e) {
            double x = UIDisplayFromSet(UISetpoint);

            // The setpoint may not go below the trimpot or above MaxSetpoint, both given in
            // display units.
            bool ok = DoWeAccept((TextBox)sender, e, keaSet, UIDisplayFromSet(UITrimpot), UIDisplayFromSet(ParentModule.MaxSetpoint), ref x);

            //We will not move the setpoint if the user attempts a key other than numeric
            if (ok) {
                this.UISetpoint = this.UISetFromDisplay(x);
            }
        }

        private void SetTxt_Leave(object sender, EventArgs e) {
            double x = 0;
            bool good = IsInputNumeric((TextBox)sender, UIDisplayFromSet(UITrimpot), UIDisplayFromSet(ParentModule.MaxSetpoint), ref x);
            if (!good) {
                this.SetTxt.Focus();
                this.SetTxt.Text = UIDisplayFromSet(UISetpoint).ToString();
                return;
            }
            this.UISetpoint = this.UISetFromDisplay(x);
        }
    }
}
