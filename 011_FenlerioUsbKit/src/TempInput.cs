/*
 * A user control that pairs a voltage text box with an optional temperature text box and keeps
 * them consistent through Module's ToTemp and FromTemp conversions. Only the voltage is stored,
 * and temperature is derived from it. Typed input, property sets and the calibration switch all
 * pass through UIUpdate, which stores the voltage, rewrites the boxes and raises InputChanged.
 * Each KeyDown handler saves its key event so that the following KeyPress can tell Return and
 * Escape from other keys. Module must be set before calibration is turned on.
 */
using System;
using System.Linq;
using System.Windows.Forms;

namespace Fenlerio.UsbKit
{
    /// <summary>
    /// Handler signature for InputChanged: only the raising control is passed, with no event data.
    /// </summary>
    public delegate void WEIInputEvent(object Sender);

    public partial class TempInput : UserControl
    {
        /// <summary>
        /// Converter between voltage and temperature; it is dereferenced whenever calibration is on
        /// or the temperature box handles input.
        /// </summary>
        public PTC10K Module;

        /// <summary>
        /// Raised by every storing UIUpdate, so property sets notify listeners as well as typing
        /// does.
        /// </summary>
        public event WEIInputEvent InputChanged;

        #region Private Fields
        private int m_iPrecision;
        private string Format;
        private bool m_bUseCalibration;
        /// <summary>
        /// The single stored value; Temperature is computed from it on each read.
        /// </summary>
        private double m_fVoltage;
        /// <summary>
        /// Last KeyDown args for each box, read by the matching KeyPress handler to find which key
        /// was pressed.
        /// </summary>
        private KeyEventArgs VoltageKeys;
        private KeyEventArgs TempKeys;

        /// <summary>
        /// The Input variants come from the text boxes and only forward to the Prop variants, which
        /// do the work.
        /// </summary>
        private enum SourceEnum { TempInput, TempProp, VoltInput, VoltProp };
        #endregion
        #region Public Properties
        public TempInput()
        {
            this.InitializeComponent();

            m_fVoltage = 0;
            // Runs before Precision is set, so Format is still null and the initial refresh writes
            // 0 with the general format; setting Precision afterwards does not rewrite the box.
            UseCalibration = false;
            Precision = 4;
        }

        private void TempInput_Load(object sender, EventArgs e)
        {

        }      

        /// <summary>
        /// Gets or sets the Precision factor in ^10.
        /// </summary>
        public int Precision
        {
            get { return m_iPrecision; }
            set
            {
                m_iPrecision = value;
                // For example, Precision 4 gives "N4", so 1.5 is shown as 1.5000.
                Format = string.Format("N{0}", value);
            }
        }

        /// <summary>
        /// Gets or sets the UI to know how to display voltage and temperature
        /// </summary>
        public bool UseCalibration
        {
            private get { return m_bUseCalibration; }
            set
            {
                m_bUseCalibration = value;
                TempLbl.Visible = value;
                TempTxt.Visible = value;
                TempUnits.Visible = value;
                TempLbl.Enabled = value;
                TempTxt.Enabled = value;
                TempUnits.Enabled = value;
                // With calibration on, temperature takes the left slot and first tab stop; with it
                // off, voltage moves left so the visible box starts at x 0.
                if (value == true)
                {
                    TempTxt.Left = CONTROL_XOFFSET_POS1;
                    TempUnits.Left = LABEL_XOFFSET_POS1;
                    TempTxt.TabIndex = 0;
                    VoltageTxt.Left = CONTROL_XOFFSET_POS2;
                    VoltageUnits.Left = LABEL_XOFFSET_POS2;
                    VoltageTxt.TabIndex = 1;
                }
                else
                {
                    TempTxt.Left = CONTROL_XOFFSET_POS2;
                    TempUnits.Left = LABEL_XOFFSET_POS2;
                    TempTxt.TabIndex = 1;
                    VoltageTxt.Left = CONTROL_XOFFSET_POS1;
                    VoltageUnits.Left = LABEL_XOFFSET_POS1;
                    VoltageTxt.TabIndex = 0;

                }
                // Self-assignment re-runs UIUpdate so the boxes are refilled for the new mode; it
                // also raises InputChanged.
                Voltage = Voltage;
            }
        }

        /// <summary>
        /// Converts temperature to voltage given the onboard temperature sensor values, and then passes through Voltage.
        /// </summary>
        public double Temperature
        {
            get
            {
                // With calibration off, reads return 0 and sets are ignored.
                if (UseCalibration == false) return 0;
                else return Module.ToTemp(Voltage);
            }
            set
            {
                if (UseCalibration == false) return;
                UIUpdate(value, SourceEnum.TempProp);
            }
        }

        /// <summary>
        /// Gets the voltage read in a textbox as be a double
        /// </summary>
        public double Voltage
        {
            get { return m_fVoltage; }
            set
            {
                UIUpdate(value, SourceEnum.VoltProp);
            }
        }
        #endregion
        #region Private members
        private const int CONTROL_XOFFSET_POS1 = 0;
        private const int CONTROL_XOFFSET_POS2 = 113;
        private const int LABEL_XOFFSET_POS1 = 68;
        private const int LABEL_XOFFSET_POS2 = 181;
        /// <summary>
        /// Parses with the current culture and accepts only values within [min, max] inclusive; num
        /// is left unchanged on failure.
        /// </summary>
        private bool IsInputNumeric(TextBox Sender, double min, double max, ref double num)
        {
            double buffer;
            if (Double.TryParse(Sender.Text, out buffer) == false) return false;

            if (buffer < min) return false;
            if (buffer > max) return false;
            num = buffer;
            return true;
        }

        /// <summary>
        /// Return commits valid, in-range text into buffer and returns true; Return with bad text,
        /// or Escape, rewrites the box from buffer's incoming value; any other key returns false.
        /// </summary>
        private bool DoWeAccept(TextBox sender, KeyPressEventArgs kpe, KeyEventArgs ke, double min, double max, ref double buffer)
        {
            double num = 0;
            bool res = false;
            bool revert = false;
            // Return and Escape are swallowed; only the fall-through branch hands the key back to
            // the text box.
            kpe.Handled = true;
            if (ke.KeyCode == Keys.Return || ke.KeyCode == Keys.Return)
            {
                if (IsInputNumeric(sender, min, max, ref num))
                {
                    buffer = num;
                    res = true;
                }
                else
                {
                    revert = true;
                }
            }
            else if (ke.KeyCode == Keys.Escape)
            {
                revert = true;
            }
            else
            {
                kpe.Handled = false;
            }
            if (revert == true) sender.Text = buffer.ToString();
            return res;
        }

        private void VoltageTxt_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Seeded with the stored voltage so that Escape or a rejected entry restores it;
            // accepted range is 0.01 to 5.0 V.
            double num = m_fVoltage;
            bool b = DoWeAccept((TextBox)sender, e, VoltageKeys, 0.01, 5.0, ref num);
            if (b== true) UIUpdate(num, SourceEnum.VoltInput);            
        }

        private void VoltageTxt_KeyDown(object sender, KeyEventArgs e)
        {
            VoltageKeys = e;
        }

        private void VoltageTxt_Leave(object sender, EventArgs e)
        {
            double num = 0;
            bool b = IsInputNumeric((TextBox)sender, 0.01, 5.0, ref num);            
            // Invalid text on leaving restores the stored voltage, while valid text is committed
            // as if Return had been pressed.
            if (b == false) VoltageTxt.Text = m_fVoltage.ToString(Format);
            else UIUpdate(num, SourceEnum.VoltInput);
        }

        private void TempTxt_KeyPress(object sender, KeyPressEventArgs e)
        {

            double num = Temperature;
            double ptf = Module.ToTemp(0.01);
            double ptt = Module.ToTemp(5);
            // ToTemp may rise or fall with voltage, so the endpoints are ordered; if ToTemp(0.01)
            // were 120 and ToTemp(5) were -20, the accepted range would be -20 to 120.
            double min = Math.Min(ptf, ptt);
            double max = Math.Max(ptf, ptt);
            bool b = DoWeAccept((TextBox)sender, e, TempKeys, min, max, ref num);
            if (b == true) UIUpdate(num, SourceEnum.TempInput);
        }

        private void TempTxt_KeyDown(object sender, KeyEventArgs e)
        {
            TempKeys = e;
        }

        private void TempTxt_Leave(object sender, EventArgs e)
        {
            double num = 0;
            double ptf = Module.ToTemp(0.01);
            double ptt = Module.ToTemp(5);
            double min = Math.Min(ptf, ptt);
            double max = Math.Max(ptf, ptt);
            bool b = IsInputNumeric((TextBox)sender, min, max, ref num);
            // Invalid text restores the temperature derived from the stored voltage.
            if (b == false) TempTxt.Text = Temperature.ToString(Format);
            else UIUpdate(num, SourceEnum.TempInput);
        }

        /// <summary>
        /// Stores the value given by its source, refreshes both text boxes and raises InputChanged
        /// </summary>
        private void UIUpdate(double Num, SourceEnum Src)
        {
            switch (Src)
            {
                // Input cases recurse once into the Prop case and return, so each path stores and
                // notifies once.
                case SourceEnum.TempInput: UIUpdate(Num, SourceEnum.TempProp); return;
                case SourceEnum.TempProp:
                    // The box shows the temperature as entered, not a round trip through ToTemp.
                    m_fVoltage = Module.FromTemp(Num);
                    TempTxt.Text = Num.ToString(Format);
                    VoltageTxt.Text = m_fVoltage.ToString(Format);
                    if (InputChanged != null) InputChanged(this);
                    break;
                case SourceEnum.VoltInput: UIUpdate(Num, SourceEnum.VoltProp); return;
                case SourceEnum.VoltProp:
                    m_fVoltage = Num;
                    VoltageTxt.Text = Num.ToString(Format);
                    // Only with calibration on is the temperature box refreshed, so Module is not
                    // needed otherwise.
                    if (this.UseCalibration == true) TempTxt.Text = Module.ToTemp(Num).ToString(Format);
                    if (InputChanged != null) InputChanged(this);
                    break;
            }
        }
        #endregion
    }
}
