/*
 * Provides a compact WinForms input for a voltage and, when calibration is on, the matching
 * temperature, kept in step through the Module's ToTemp and FromTemp conversions. Typed values are
 * checked against the 0.01–5 V range (or its temperature image) and committed on Return or when
 * focus leaves a box; Escape or bad input restores the last value. KeyDown handlers store each
 * key's args so the following KeyPress can tell which key it was. All commits and property sets go
 * through UIUpdate, which stores the voltage, refreshes both boxes and raises InputChanged.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace Fenlerio.UsbKit
{
    public partial class LDTCTempInput : UserControl
    {
        // x axis control offsets CONTROL_XOFFSET_POS1 and CONTROL_POS2 might need to change if
        // the border size dsecribed in Winforms.designer changes (Temperature UI designer file)

        private const int CONTROL_XOFFSET_POS1 = 0;
        /// <summary>
        /// The second slot starts 113 pixels right of the first, matching where the designer places
        /// the temperature box.
        /// </summary>
        private const int CONTROL_XOFFSET_POS2 = CONTROL_XOFFSET_POS1 + 113 ;   
        private const int LABEL_XOFFSET_POS1= CONTROL_XOFFSET_POS1 + 68;     
        /// <summary>
        /// Unit labels sit 68 pixels right of their box, so slot two's label lands at 113 + 68 =
        /// 181.
        /// </summary>
        private const int LABEL_XOFFSET_POS2 = CONTROL_XOFFSET_POS2 + 68; 


        /// <summary>
        /// Input means the user typed the value; Prop means code set it through a property; both
        /// Input cases end in the matching Prop case.
        /// </summary>
        private enum SourceEnum { TempInput, TempProp, VoltInput, VoltProp }

        /// <summary>
        /// Must be set before calibration is used or any temperature is typed, since those paths
        /// call ToTemp or FromTemp on it.
        /// </summary>
        public LDTCxx20TC Module;

        private event WEIInputEvent m_Event;

        private int m_iPrecision;
        private string Format;
        private bool m_bUseCalibration;

        /// <summary>
        /// The voltage is the only stored value; the temperature is always derived from it.
        /// </summary>
        private double m_fVoltage;
        /// <summary>
        /// Set by KeyDown and read by the KeyPress that follows for the same key.
        /// </summary>
        private KeyEventArgs VoltageKeys;
        private KeyEventArgs TempKeys;

        public event WEIInputEvent InputChanged
        {
            add
            {
                // Lock-free update: the delegate is recombined and swapped in only if no other
                // thread changed m_Event meanwhile, otherwise the loop retries with the newer
                // value.
                WEIInputEvent oldEvent, myEvent = m_Event;
                do
                {
                    oldEvent = myEvent;
                    WEIInputEvent newEvent = (WEIInputEvent)Delegate.Combine(oldEvent, value);
                    myEvent = System.Threading.Interlocked.CompareExchange<WEIInputEvent>(ref m_Event, newEvent, oldEvent);
                } while (myEvent != oldEvent);
            }
            remove
            {
                WEIInputEvent oldEvent, myEvent = m_Event;
                do
                {
                    oldEvent = myEvent;
                    WEIInputEvent newEvent = (WEIInputEvent)Delegate.Remove(oldEvent, value);
                    myEvent = System.Threading.Interlocked.CompareExchange<WEIInputEvent>(ref m_Event, newEvent, oldEvent);
                } while (myEvent != oldEvent);
            }
        }

        public LDTCTempInput()
        {
            InitializeComponent();

            m_fVoltage = 0;
            // Also lays out the boxes and refreshes the voltage text, through the UseCalibration
            // setter.
            UseCalibration = false;
            Precision = 4;
        }

        private void TempInput_Load(object sender, EventArgs e)
        {

        }

        public int Precision
        {
            get { return m_iPrecision; }
            set
            {
                m_iPrecision = value;
                // Builds a .NET numeric format string, e.g. 4 gives "N4", so 2.5 shows as "2.5000"
                // in the current culture.
                Format = string.Format("N{0}", value);
            }
        }

        public bool UseCalibration
        {
            private get { return m_bUseCalibration; }
            set
            {
                m_bUseCalibration = value;

                // With calibration off the temperature box, arrow and unit are hidden and
                // disabled, leaving only the voltage input.
                TempLbl.Visible = value;
                TempTxt.Visible = value;
                TempUnits.Visible = value;

                TempLbl.Enabled = value;
                TempTxt.Enabled = value;
                TempUnits.Enabled = value;
                
                // When calibrated, temperature takes the first slot and first tab stop and voltage
                // moves to the second; otherwise voltage takes the first slot.
                if (value)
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

                // Reassigning the voltage runs it through UIUpdate, so the temperature box is
                // refilled for the new mode and InputChanged is raised.
                Voltage = Voltage;
            }
        }

        public double Temperature
        {
            get {
                if (!UseCalibration)
                    return 0;

                // Converts the stored voltage each time it is read, so it follows whatever
                // Module.ToTemp returns now.
                return Module.ToTemp(Voltage); 
            }
            set
            { 
                // Without calibration there is no conversion, so temperature sets are ignored.
                if (!UseCalibration)
                    return;

                UIUpdate(value, SourceEnum.TempProp);
            }
        }

        public double Voltage
        {
            get { return m_fVoltage; }
            set 
            {
                UIUpdate(value, SourceEnum.VoltProp);
            }
        }

        #region Helper methods

            /// <summary>
            /// Parses with the current culture and accepts only values within the inclusive range
            /// min to max; num is written only on success.
            /// </summary>
            private bool IsInputNumeric(TextBox Sender,  double min, double max, ref double num)
            {
                double buffer = 0;
                if (!double.TryParse(Sender.Text, out buffer))
                    return false;

                if (buffer < min)
                    return false;

                if (buffer > max)
                    return false;

                num = buffer;

                return true;
            }

            /// <summary>
            /// Decides what a key does: Return commits a valid in-range value into buffer and
            /// returns true; Return with bad input, or Escape, puts buffer back into the box and
            /// returns false; any other key is passed on to the box.
            /// </summary>
            private bool DoWeAccept(TextBox sender, KeyPressEventArgs kpe, KeyEventArgs ke, double min, double max, ref double buffer)
            {
                double num = 0;
                bool update = false;
                bool replace = false;

                // Marked handled first so Return and Escape add no character; reset below for
                // ordinary keys.
                kpe.Handled = true; // eat the key press (don't print that annoying ding!!)

                // accept on return, otherwise toss input away and restore the existing value
                if (ke.KeyCode == Keys.Return || ke.KeyCode == Keys.Return)
                {
                    // E.g. with buffer at 2.5, typing 7 then Return fails the 5 V limit, so the
                    // box is reset to "2.5".
                    if (IsInputNumeric(sender, min, max, ref num))
                    {
                        buffer = num; // store the new value
                        update = true;  // trigger the external event
                    }
                    else
                        replace = true;
                }
                else if (ke.KeyCode == Keys.Escape)
                    replace = true;
                else
                    kpe.Handled = false;    // we wish to except any non navigation keys

                // replace indicators
                if (replace)
                    sender.Text = buffer.ToString();

                return update;
            }

        #endregion

        #region Input voltage event handlers

            private void VoltageTxt_KeyPress(object sender, KeyPressEventArgs e)
            {
                double num = Voltage;
                // Limits are 0.01 to 5 volts; the same range is used when focus leaves.
                bool b = DoWeAccept((TextBox)sender, e, VoltageKeys, .01, 5, ref num);
                if (b) 
                    UIUpdate(num, SourceEnum.VoltInput);    // trigger the the correct event
            }

            private void VoltageTxt_KeyDown(object sender, KeyEventArgs e)
            {
                VoltageKeys = e;
            }

            /// <summary>
            /// Leaving commits any valid text, even text already committed with Return, so
            /// InputChanged can fire again; invalid text is replaced by the stored voltage.
            /// </summary>
            private void VoltageTxt_Leave(object sender, EventArgs e)
            {
                double num = 0;
                bool b = IsInputNumeric((TextBox)sender, .01, 5, ref num);
                if (!b)
                {
                    VoltageTxt.Text = Voltage.ToString(Format);
                    return;
                }

                UIUpdate(num, SourceEnum.VoltInput);    // trigger the the correct event
            }

        #endregion

        #region Input Temperature event handlers

            private void TempTxt_KeyPress(object sender, KeyPressEventArgs e)
            {
                double num = Temperature;

                // The allowed temperatures are the images of the 0.01 V and 5 V limits.
                double min = Module.ToTemp(.01);
                double max = Module.ToTemp(5);
                // Min and Max are taken so the range is valid whether ToTemp rises or falls with
                // voltage.
                double realMin = Math.Min(min, max);
                double realMax = Math.Max(min, max);

                bool b = DoWeAccept((TextBox)sender, e, TempKeys, realMin, realMax, ref num);
                if (b)
                    UIUpdate(num, SourceEnum.TempInput);
            }

            private void TempTxt_KeyDown(object sender, KeyEventArgs e)
            {
                TempKeys = e;
            }
 
            /// <summary>
            /// Same checks as the KeyPress path, but on invalid text the box shows the temperature
            /// derived from the stored voltage.
            /// </summary>
            private void TempTxt_Leave(object sender, EventArgs e)
            {
                double num = 0;
                double min = Module.ToTemp(.01);
                double max = Module.ToTemp(5);
                double realMin = Math.Min(min, max);
                double realMax = Math.Max(min, max);

                bool b = IsInputNumeric((TextBox)sender, realMin, realMax, ref num);
                if (!b)
                {
                    TempTxt.Text = Temperature.ToString(Format);
                    return;
                }

                UIUpdate(num, SourceEnum.TempInput);    // trigger the the correct event
            }


        #endregion


           
        /// <summary>
        /// Single path for every change: it updates m_fVoltage and both text boxes, then raises
        /// InputChanged with this control as sender.
        /// </summary>
        private void UIUpdate(double Num, SourceEnum Src)
        {
            switch (Src)
            {
                #region TempInput - user expects new temperature

                case SourceEnum.TempInput: 
                    UIUpdate(Num, SourceEnum.TempProp); 
                    break;

                #endregion

                #region TempProp - new temp is dicatated by property

                case SourceEnum.TempProp:
                    try
                    {
                        // The voltage is derived from the temperature; the temperature box shows
                        // the requested value as given, not a round trip through ToTemp.
                        if (m_bUseCalibration)
                            m_fVoltage = Module.FromTemp(Num);

                        TempTxt.Text = Num.ToString(Format);
                        VoltageTxt.Text = m_fVoltage.ToString(Format);
                        if (m_Event != null)
                            m_Event(this);
                    }
                    catch (Exception ex)
                    {
                        // If a conversion throws, the stored voltage keeps its old value, an error
                        // box shows, and focus moves to the voltage box.
                        MessageBox.Show(this, ex.Message, "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        VoltageTxt.Focus();
                    }
                    break;
                #endregion

                #region VoltInput - user expects new voltage

                case SourceEnum.VoltInput: 
                    UIUpdate(Num, SourceEnum.VoltProp); 
                    break;

                #endregion

                #region VoltProp - voltage is dictated by property

                // The temperature box is filled before the voltage is stored, so if ToTemp throws,
                // m_fVoltage and the voltage text stay unchanged.
                case SourceEnum.VoltProp:
                    try
                    {
                        // if we are using calibration, calc the new temp and update the ui
                        if (UseCalibration)
                            TempTxt.Text = Module.ToTemp(Num).ToString(Format); 

                        m_fVoltage = Num;

                        VoltageTxt.Text = Num.ToString(Format);
                        if (m_Event != null)
                            m_Event(this);
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(this, ex.Message, "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        // After an error, focus moves to the temperature box.
                        TempTxt.Focus();
                    }
                    break;

                #endregion
            }
        }
    }

    /// <summary>
    /// Raised with the LDTCTempInput whose value changed.
    /// </summary>
    public delegate void WEIInputEvent(object Sender);
}
