/*
 * A WinForms user control that shows and edits the settings of the LaserDiodeModule given to its
 * constructor: feedback mode, photodiode range, transfer function, trimpot, setpoint, output
 * enable and temperature-limit behaviour. ApplyConfig loads an LDTC_LDConfig into both the
 * controls and the module, and UpdateMonitors refreshes the current, photodiode and power readouts
 * each time it is called. User edits go through the UITrimpot, UISetpoint and UIPDXfer properties.
 * These write the module, show an error box if the module setter throws, and redraw the readouts
 * from whichever value then holds. Text boxes commit on Return or on losing focus, with KeyDown
 * storing each key's arguments for the KeyPress that follows. Module values are multiplied by 1000
 * for mA or 1e6 for µA for display, depending on the module's Mode.
 */
using System;
using System.Windows.Forms;

namespace Fenlerio.UsbKit
{
    public class LaserDiodeControl : UserControl
    {
        /// <summary>
        /// Every handler and property below reads or writes this module, so it must be set before
        /// any event can fire.
        /// </summary>
        public LaserDiodeModule ParentModule;
        #region global stuff
        /// <summary>
        /// Hold the KeyEventArgs from the latest KeyDown on SetTxt, SetTrimpotTxt and PDXferTxt.
        /// Each KeyPress handler passes its field to DoWeAccept to tell Return and Escape from
        /// other keys, which relies on WinForms raising KeyDown before KeyPress.
        /// </summary>
        private KeyEventArgs keaSet;
        private KeyEventArgs keaTrimpot;
        private KeyEventArgs keaPDXfer;

        /// <summary>
        /// Number formats for the monitor readouts; ApplyConfig replaces both with the config's
        /// FormatLD and FormatPD. Other readouts use the default ToString format, and DoWeAccept
        /// restores with N3.
        /// </summary>
        private string FORMAT_POWER = "N2";
        private string FORMAT_CURRENT = "N3";

        /// <summary>
        /// True only while SetBar_Scroll drives UISetpoint, so the setter leaves the bar where the
        /// user dragged it instead of re-rounding it from the new value.
        /// </summary>
        private bool m_bUpdateFromScroll = false;

        public LaserDiodeControl(LaserDiodeModule PMod)
        {
            // InitializeComponent runs before ParentModule is set; the designer code sets no
            // Checked or Text that would raise the handlers, so nothing touches the module yet.
            InitializeComponent();
            ParentModule = PMod;
       }

        private void LaserDiodeControl_Load(object sender, EventArgs e)
        {
            // The optional-input group and its local-switch checkbox are hidden when the control
            // first loads.
            OptionalInputGrp.Visible = false;
        }
        #endregion

        #region update UI based on config values

        public void UpdateMonitors()
        {
            // Imon is scaled by 1000 for the mA readout and Pmon by 1e6 for the µA readout, e.g.
            // an Imon of 0.0254 shows as 25.400 with N3.
            IMonTxt.Text     = UIDisplayFromLDI(ParentModule.Imon).ToString(FORMAT_CURRENT);   
            PMonTxt.Text     = UIDisplayFromPDI(ParentModule.Pmon).ToString(FORMAT_POWER);

            PMonPwrTxt.Text  = ParentModule.PDPower.ToString(FORMAT_POWER);
        
            // When the module reports Interlock while output is enabled and the temperature limit
            // is not ignored, the box is unticked; its CheckedChanged handler then writes Enable =
            // false to the module. If the box is already unticked no event fires.
            if (!ParentModule.IgnoreTempLimit && ParentModule.Interlock && ParentModule.Enable)
            {
                EnableChk.Checked = false;
            }
        }


        /// <summary>
        /// Order matters: checking the range and mode radios fires their handlers, which rescale
        /// trimpot and setpoint from the module's current values, so the config's Trimpot and
        /// Setpoint are written afterwards and override that. Trimpot goes first because its setter
        /// re-applies the setpoint and is the setpoint's lower bound.
        /// </summary>
        public void ApplyConfig(LDTC_LDConfig Config)
        {
            FORMAT_CURRENT = Config.FormatLD;
            FORMAT_POWER   = Config.FormatPD;

            // $NUM in the designer label text becomes the config limit scaled by 1e6, so a limit
            // of 0.0005 shows as 500 µA.
            PDRngHighRad.Text            = PDRngHighRad.Text.Replace("$NUM", (1e6 * Config.IPDmax_high).ToString());
            PDRngLowRad.Text             = PDRngLowRad.Text.Replace("$NUM", (1e6 * Config.IPDmax_low).ToString());
			// The group is hidden unless the config allows range selection, but the radio state
			// below is still set from Config.Range either way.
			PDRangeGrp.Visible           = Config.UIEnablePDRange;
            // Checking a radio that was unchecked raises its CheckedChanged handler, which writes
            // Range to the module; if it is already checked, nothing is raised.
            if (Config.Range == LDTC_LDConfig.PDRangeEnum.RangeHigh)
            {
                PDRngHighRad.Checked = true;
            }
            else
            {
                PDRngLowRad.Checked = true;
            }

            // As with the range, only a change of radio raises the mode handler that writes Mode
            // and updates units and readouts.
            if (Config.Mode == LDTC_LDConfig.FBModeEnum.Current)
            {
                CCRad.Checked=true;
            }
            else
            {
                CPRad.Checked=true;
            }

			PDXferTxt.Text               = Config.PDTransferFunction.ToString();
			// The transfer function goes straight to the module here, without the 0..1 check the
			// text box handlers apply.
			ParentModule.PDTransferFunction = Config.PDTransferFunction;

            PowerChk.Checked             = Config.EnablePDConversion;
            // Called directly because CheckedChanged is not raised when Checked already holds the
            // config value, so the module's EnablePDConversion and the readout visibility are set
            // either way.
            PowerChk_CheckedChanged(null, null);
                   
			UITrimpot                    = Config.Trimpot;
			UISetpoint                   = Config.Setpoint;

			EnableChk.Checked            = Config.Enabled;
			// Called directly for the same reason, so the module's Enable always matches the
			// config.
			EnableChk_CheckedChanged(null, null);
            
			// IgnoreTempLimit true selects the No radio, meaning the laser is not shut down when
			// temperature limits are exceeded.
			if (Config.IgnoreTempLimit)
			{
				InterlockNoRad.Checked = true;
			}
			else
			{
				InterlockYesRad.Checked = true;
			}
        }

        #endregion
        //________________________________________________________________________
        //INPUT PARSING FUNCTIONS
        //gather text box text into a double within the allowable range, leaving
        //the output unchanged if unsuccessful
        private bool IsInputNumeric(TextBox Sender, double min, double max, ref double num)
        {
            double doubleBuff = 0;
			bool bOut = false;

            // On a parse failure TryParse leaves doubleBuff at 0; bOut is already false, so the
            // range checks cannot make it true. Both bounds are inclusive: with min 0 and max 1,
            // "1" passes and "1.5" fails, leaving num as it was.
            bOut = double.TryParse(Sender.Text, out doubleBuff);
            //check the range as an afterthought on top of the parsing results
            if (doubleBuff < min)
                bOut = false;
            if (doubleBuff > max)
                bOut = false;

            //if we passed, assign to the output variable
            if (bOut)
            {
                num = doubleBuff;
            }
            return bOut;
        }

        //generalized helper function
        private bool DoWeAccept(System.Windows.Forms.TextBox sender, KeyPressEventArgs kpe, KeyEventArgs ke, double min, double max, ref double buffer)
        {
            double num = 0;
            bool bOut = false;
            bool bReturn = false;
		
            // Handled starts true so Return and Escape characters never reach the text box; for
            // any other key it is reset to false and the character is typed normally.
            kpe.Handled = true; //block any character typing in the textbox

            // On Return a valid in-range value is copied into buffer and true is returned; an
            // invalid one restores the box from buffer, which still holds the caller's current
            // value.
            if ((ke.KeyCode == Keys.Return) || (ke.KeyCode == Keys.Return)) //if the user hit return
            {
                if (this.IsInputNumeric(sender, min, max, ref num)) //check if the input parses correctly
                {//accept a new value, pass it back
                    buffer = num;
                    bOut = true;
                }
                else { bReturn = true;}//if it doesn't parse correctly, reverse the change
            }
            else if (ke.KeyCode == Keys.Escape) { bReturn = true; }//reverse change on escape
            else //or if any other key was pressed
                kpe.Handled = false; //we don't want to handle it

            // The restore always uses N3, so a current value of 25 shows as 25.000.
            if (bReturn)
                sender.Text = buffer.ToString("N3"); //update the display

            // True only for Return with valid input; callers write the module only then.
            return bOut;
		}

		//Drive the hardware Trimpot position.
		//Setpoint changes to match.
        private double UITrimpot
        {
            get { return this.ParentModule.Trimpot; }
			set
			{
				// Starts as the current module value so that, if the module setter throws, the
				// readouts are redrawn from the value still in force.
				double dOut = this.UITrimpot;
				try
				{
					this.ParentModule.Trimpot = value;
					dOut = value;
				}
				catch
				{
					string message;
					
					message = string.Format("Invalid trimpot value specified.");

					MessageBox.Show(this, message, "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
				// Set the readouts to match the current hardware state.
				string strOut = UIDisplayFromSet(dOut).ToString();
				// The trimpot box and the bar's minimum label both show the trimpot, since the
				// setpoint cannot go below it.
				this.SetTrimpotTxt.Text = strOut;
				this.SetMinLbl.Text = strOut;
				// Self-assignment runs the UISetpoint setter again so the setpoint text and bar
				// position are recomputed against the new lower bound.
				this.UISetpoint = this.UISetpoint; // force a recalculation on the setpoint readouts

                // Equivalent power is the trimpot times PDTransferFunction, e.g. 0.0002 × 0.5 =
                // 0.0001.
                this.TrimpotPwrTxt.Text = (value * ParentModule.PDTransferFunction).ToString(); // Set the power readout.
			}
		}
		//Drive the laser setpoint
		//Hardware Trimpot remains unchanged.
		private double UISetpoint
		{
			get { return this.ParentModule.Setpoint; }
			set
			{
				// Same pattern as UITrimpot: if the module throws, dOut keeps the old setpoint for
				// the readouts.
				double dOut = this.UISetpoint;
				try
				{
					this.ParentModule.Setpoint = value;
					dOut = value;
				}
				catch
				{
					string message;
					
					message = "Invalid set point value specified.";
					
					MessageBox.Show(this, message, "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
				// Set the setpoint readouts.

                this.SetPwrTxt.Text = (value * ParentModule.PDTransferFunction).ToString();

				// When the trimpot equals the maximum the bar has no span and the scaling below
				// would divide by zero, so the bar is parked at 0 and the text shows the trimpot.
				if (this.ParentModule.MaxSetpoint == this.UITrimpot)
				{
					this.SetBar.Value = 0;
					this.SetTxt.Text = this.UIDisplayFromSet(this.UITrimpot).ToString();
				}
				else
				{					
					// Shows dOut, the value actually held, which is the old setpoint if the module
					// threw.
					string strOut = this.UIDisplayFromSet(dOut).ToString();
					this.SetTxt.Text = strOut;

					// Update the bar if we weren't told not to.
					if (!this.m_bUpdateFromScroll)
					{
						// Bar span in ticks; with the designer's 0..100 this is 100.
						double dRange = this.SetBar.Maximum - this.SetBar.Minimum;
						// For example, trimpot 20, max 100 and value 60 give 0.5, which puts the
						// bar at 0 + 0.5 * 100 = 50. A value outside trimpot..max is clamped to the
						// track, since TrackBar.Value throws.
						double dScalingFactor = (dOut - this.UITrimpot)/(this.ParentModule.MaxSetpoint - this.UITrimpot);
						this.SetBar.Value = Math.Max(this.SetBar.Minimum, Math.Min(this.SetBar.Maximum, (int) Math.Round(this.SetBar.Minimum + (dScalingFactor)*dRange)));
					}
				}
			}
		}
		//Drive the PD Xfer setting
		private double UIPDXfer
		{
			get { return this.ParentModule.PDTransferFunction; }
			set
			{
				// The box is refilled with the previous module value unless the new one is
				// accepted, so a rejected entry leaves the old number on screen.
				string strOut = this.UIPDXfer.ToString();
				try
				{
					this.ParentModule.PDTransferFunction = value;
					strOut = value.ToString();
				}
				catch
				{
					string message;
					
					message = "Invalid PD transfer function specified.";
					
					MessageBox.Show(this, message, "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
				this.PDXferTxt.Text = strOut;
			}
		}
		
		// Convenience functions to convert all units
		private double UIPDIFromDisplay(double src)
		{
			// Display µA to amps: 250 µA becomes 0.00025.
			return src/1e+6;
		}
		
		private double UIDisplayFromPDI(double src)
		{
			return src*1e+6;
		}

		private double UILDIFromDisplay(double src)
		{
			// Display mA to amps: 25 mA becomes 0.025.
			return src/1000;
		}
		private double UIDisplayFromLDI(double src)
		{
			return src*1000;
		}

		private double UISetFromDisplay(double src)
		{
			// Setpoint and trimpot units follow the module's Mode at call time, mA in current mode
			// and µA in power mode. The mode handlers change Mode before writing trimpot and
			// setpoint, so those readouts come out in the new units.
			if (this.ParentModule.Mode == LDTC_LDConfig.FBModeEnum.Current)
			{
				return this.UILDIFromDisplay(src);
			}
			else
			{
				return this.UIPDIFromDisplay(src);
			}
		}

		private double UIDisplayFromSet(double src)
		{
			if (this.ParentModule.Mode == LDTC_LDConfig.FBModeEnum.Current)
			{
				return this.UIDisplayFromLDI(src);
			}
			else
			{
				return this.UIDisplayFromPDI(src);
			}
		}
		//Convenience functions for unit strings
		private string UIUnitsLDI
		{
			get { return "mA"; }
		}
		private string UIUnitsPDI
		{
			// The escape keeps the micro sign independent of the source file's encoding.
			get { return "\u00B5A"; }
		}
		private string UISetUnits
		{
			get 
			{
				if (this.ParentModule.Mode == LDTC_LDConfig.FBModeEnum.Current)
				{
					return this.UIUnitsLDI;
				}
				else
				{
					return this.UIUnitsPDI;
				}
			}
		}

		// Utility function to update the units on teh readouts
		private void UISetUnitsByMode()
		{
			// Both the setpoint and trimpot unit labels follow the mode; until a mode handler runs
			// they keep their designer text.
			string units = this.UISetUnits;
			this.SetUnits.Text = units;
			this.SetTrimpotUnits.Text = units;
		}
		private void UISetPowerControlState()
		{
			// Monitor power shows whenever conversion is ticked; the equivalent-power readouts for
			// trimpot and setpoint also need power feedback mode, so ticking it in current mode
			// shows only the monitor power.
			bool bEnable = this.PowerChk.Checked;
            bool bEnableEquiv = bEnable && (ParentModule.Mode == LDTC_LDConfig.FBModeEnum.Power);

			this.TrimpotPwrLbl.Visible	= bEnableEquiv;
			this.TrimpotPwrTxt.Visible	= bEnableEquiv;
			this.TrimpotPwrUnits.Visible = bEnableEquiv;
								
			this.SetPwrLbl.Visible		= bEnableEquiv; 
			this.SetPwrTxt.Visible		= bEnableEquiv;
			this.SetPwrUnits.Visible		= bEnableEquiv;
	
			this.PMonPwrLbl.Visible		= bEnable;
			this.PMonPwrTxt.Visible		= bEnable;
			this.PMonPwrUnits.Visible	= bEnable;
		}

        #region event handlers

        private void CCRad_CheckedChanged(object sender, EventArgs e)
        {
            // Only the radio that became checked acts; the one being unchecked also raises
            // CheckedChanged and is ignored here.
            if (this.CCRad.Checked)
            {
				// Get the previous values of the setpoint and Trimpot.
				double dTrimpotPrev = this.UITrimpot/this.ParentModule.MaxSetpoint;
                // Setpoint as a fraction of the trimpot-to-max span: trimpot 20, setpoint 60 and
                // max 100 give 0.2 for the trimpot and 0.5 for the setpoint. A zero span gives 0/0
                // = NaN, replaced by 0 so the setpoint lands on the trimpot.
                double dSetpointPrev = (this.UISetpoint - this.UITrimpot)/(this.ParentModule.MaxSetpoint - this.UITrimpot);
                if (double.IsNaN(dSetpointPrev))
                dSetpointPrev = 0;
				
				// MaxSetpoint is read again after the mode change; if it becomes 50, the example
				// gives trimpot 0.2 × 50 = 10 and setpoint 10 + 0.5 × 40 = 30.
				this.ParentModule.Mode = LDTC_LDConfig.FBModeEnum.Current;
				this.UISetUnitsByMode();
				this.UITrimpot = dTrimpotPrev * this.ParentModule.MaxSetpoint;
                // The setpoint is written after the trimpot because the trimpot setter re-applies
                // the old setpoint, which may lie outside the new span until this line.
                this.UISetpoint = this.UITrimpot + dSetpointPrev * (this.ParentModule.MaxSetpoint - this.UITrimpot);
                
                this.SetMaxLbl.Text = this.UIDisplayFromSet(this.ParentModule.MaxSetpoint).ToString();
				this.UISetPowerControlState();
            }
        }

        /// <summary>
        /// Mirror of CCRad_CheckedChanged for power feedback; the same fraction trace applies.
        /// </summary>
        private void CPRad_CheckedChanged(object sender, EventArgs e)
        {
            if (this.CPRad.Checked)
            {
				// Get the previous values of the setpoint and Trimpot.
				double dTrimpotPrev  = this.UITrimpot/this.ParentModule.MaxSetpoint;
                double dSetpointPrev = (this.UISetpoint - this.UITrimpot)/(this.ParentModule.MaxSetpoint - this.UITrimpot);
                if (double.IsNaN(dSetpointPrev))
					dSetpointPrev = 0;

                this.ParentModule.Mode = LDTC_LDConfig.FBModeEnum.Power;
                this.UISetUnitsByMode();
				this.UITrimpot = dTrimpotPrev*this.ParentModule.MaxSetpoint; // hold the percentage
				// Hold the percentage between trimpot (as a lower bound) and max (as a fixed upper bound).
                this.UISetpoint = this.UITrimpot + dSetpointPrev*(this.ParentModule.MaxSetpoint - this.UITrimpot);
                
				this.SetMaxLbl.Text = this.UIDisplayFromSet(this.ParentModule.MaxSetpoint).ToString(); // update the top readout.
				this.UISetPowerControlState(); // re-evaluate power control visibility
            }
        }

        /// <summary>
        /// Same fraction-keeping rescale as the mode handlers, but for the photodiode range; units
        /// stay the same, so the unit labels and power visibility are not touched.
        /// </summary>
        private void PDRngHighRad_CheckedChanged(object sender, EventArgs e)
        {
            if (this.PDRngHighRad.Checked)
            {
                // Get the previous values of the setpoint and Trimpot.
				double dTrimpotPrev  = this.UITrimpot/this.ParentModule.MaxSetpoint;
                double dSetpointPrev = (this.UISetpoint - this.UITrimpot)/(this.ParentModule.MaxSetpoint - this.UITrimpot);
				
                if (double.IsNaN(dSetpointPrev))
                    dSetpointPrev = 0;
                //switch PD range presets
                this.ParentModule.Range = LDTC_LDConfig.PDRangeEnum.RangeHigh;
                // Set the Trimpot and Setpoint to maintain the previous percentages
				this.UITrimpot  = dTrimpotPrev*this.ParentModule.MaxSetpoint;
				this.UISetpoint = this.UITrimpot + dSetpointPrev*(this.ParentModule.MaxSetpoint - this.UITrimpot);

				this.SetMaxLbl.Text = this.UIDisplayFromSet(this.ParentModule.MaxSetpoint).ToString();
            }
        }
        
		private void PDRngLowRad_CheckedChanged(object sender, EventArgs e)
        {
            if (this.PDRngLowRad.Checked)
            {
				// Get the previous values of the setpoint and Trimpot.
				double dTrimpotPrev  = this.UITrimpot/this.ParentModule.MaxSetpoint;
                double dSetpointPrev = (this.UISetpoint - this.UITrimpot)/(this.ParentModule.MaxSetpoint - this.UITrimpot);

                if (double.IsNaN(dSetpointPrev))
                    dSetpointPrev = 0;
                // Range is written before the rescale so the new MaxSetpoint is the one the
                // fractions are applied to.
                this.ParentModule.Range = LDTC_LDConfig.PDRangeEnum.RangeLow;
				this.UITrimpot  = dTrimpotPrev*this.ParentModule.MaxSetpoint;
				this.UISetpoint = this.UITrimpot + dSetpointPrev*(this.ParentModule.MaxSetpoint - this.UITrimpot);

				this.SetMaxLbl.Text = this.UIDisplayFromSet(this.ParentModule.MaxSetpoint).ToString();
           }
        }

        private void PowerChk_CheckedChanged(object sender, EventArgs e)
        {
			// Both calls only read PowerChk.Checked, so ApplyConfig can call this handler with
			// null arguments.
			this.UISetPowerControlState(); // update state of readouts
            this.ParentModule.EnablePDConversion = PowerChk.Checked;
        }
        
		private void EnableChk_CheckedChanged(object sender, EventArgs e)
        {
            // Also runs when UpdateMonitors unticks the box, so the interlock disables the module
            // through this path.
            this.ParentModule.Enable = this.EnableChk.Checked;
        }

        private void InterlockYesRad_CheckedChanged(object sender, EventArgs e)
        {
            // Yes means shut down on exceeding the temperature limits, so IgnoreTempLimit is
            // false; the No radio's handler sets the reverse.
            if (InterlockYesRad.Checked)
            {
                this.ParentModule.IgnoreTempLimit = false;
            }
        }

        private void InterlockNoRad_CheckedChanged(object sender, EventArgs e)
        {
            if (InterlockNoRad.Checked)
            {
                this.ParentModule.IgnoreTempLimit = true;
            }
        }
		
		// Convert a scrollbar change into a setpoint change, suppressing the scrollbar update
		// that the setpoint would otherwise feed back.
		private void SetBar_Scroll(object sender, EventArgs e)
        {
            double dRangeHard = this.ParentModule.MaxSetpoint - this.UITrimpot;
			double dRangeTicks = this.SetBar.Maximum - this.SetBar.Minimum;
			this.m_bUpdateFromScroll = true;
			// Maps ticks back onto the trimpot..max span: trimpot 20, max 100 and bar 50 of 100
			// give 20 + 50 × 80 / 100 = 60. The flag is cleared right after so later setpoint
			// changes move the bar again.
			this.UISetpoint = this.UITrimpot + (SetBar.Value*dRangeHard)/dRangeTicks;
			this.m_bUpdateFromScroll = false;
        }
		
		// Parse text input from the Trimpot textbox.
        private void SetTrimpotTxt_KeyDown(object sender, KeyEventArgs e)
        {
            // Stored for the KeyPress that follows; DoWeAccept reads its KeyCode.
            this.keaTrimpot = e;
        }
        
		private void SetTrimpotTxt_KeyPress(object sender, KeyPressEventArgs e)
        {
			// Current trimpot in display units; DoWeAccept replaces it only on a valid Return and
			// otherwise uses it to restore the box.
			double dOut = this.UIDisplayFromSet(this.UITrimpot);
			// Accepted trimpot entries run from 0 to the maximum setpoint, in display units.
			bool bAccept = this.DoWeAccept((TextBox) sender, e, keaTrimpot, 
				0, 
				this.UIDisplayFromSet(this.ParentModule.MaxSetpoint), 
				ref dOut);
			if (bAccept)
			{
				this.UITrimpot = this.UISetFromDisplay(dOut);
			}
        }
		
		// Look at the trimpot textbox when it loses focus. This addresses the case where an input
		// was entered, but didn't trigger a send-to-hardware.
		private void SetTrimpotTxt_Leave(object sender, EventArgs e)
        {
			double dOutput = 0;
			// Invalid text puts focus back on the box and restores the current trimpot; valid text
			// is sent even if Return was never pressed.
			bool bAccept = this.IsInputNumeric( (TextBox) sender, 0, 
				this.UIDisplayFromSet(this.ParentModule.MaxSetpoint), 
				ref dOutput);
			if (!bAccept)
			{
				this.SetTrimpotTxt.Focus();
				this.SetTrimpotTxt.Text = this.UIDisplayFromSet(this.UITrimpot).ToString();
			}
			else
			{
				this.UITrimpot = this.UISetFromDisplay(dOutput);
			}
        }

		private void PDXferTxt_KeyDown(object sender, KeyEventArgs e)
        {
            this.keaPDXfer = e;
        }
        
		private void PDXferTxt_KeyPress(object sender, KeyPressEventArgs e)
        {
			double dOut = this.UIPDXfer;
			// Transfer function entries must lie in 0..1 inclusive.
			bool bAccept = this.DoWeAccept((TextBox) sender, e, keaPDXfer, 
				0, 
				1, 
				ref dOut);
			if (bAccept)
			{
				this.UIPDXfer = dOut; // No unit conversion needed here.
			}
        }
		
		// With text input, must verify the final value if the user had no intention of triggering a change.
		private void PDXferTxt_Leave(object sender, EventArgs e)
        {
			double dOutput = 0;
			// Same check as the key path, so leaving the box sends or restores just as Return or
			// Escape would.
			bool bAccept = this.IsInputNumeric( (TextBox) sender, 0, 1, ref dOutput);
			if (!bAccept)
			{
				this.PDXferTxt.Focus();
				this.PDXferTxt.Text = this.UIPDXfer.ToString();
			}
			else
			{
				this.UIPDXfer = dOutput;
			}
        }

        private void SetTxt_KeyDown(object sender, KeyEventArgs e)
        {
            this.keaSet = e;
        }

        private void SetTxt_KeyPress(object sender, KeyPressEventArgs e)
        {
			double dOut = this.UIDisplayFromSet(this.UISetpoint);
			// Setpoint entries must lie between the trimpot and the maximum, both in display
			// units, e.g. 20 to 100 mA.
			bool bAccept = this.DoWeAccept((TextBox) sender, e, keaSet, 
				this.UIDisplayFromSet(this.UITrimpot), 
				this.UIDisplayFromSet(this.ParentModule.MaxSetpoint), 
				ref dOut);
			if (bAccept)
			{
				this.UISetpoint = this.UISetFromDisplay(dOut);
			}
        }

		// Look at the setpoint textbox when it loses focus. This addresses the case where an input
		// was entered, but didn't trigger a send-to-hardware.
        private void SetTxt_Leave(object sender, EventArgs e)
        {
			double dOutput = 0;
			// The lower bound is the current trimpot, so a value below it is rejected and the box
			// is refilled with the setpoint.
			bool bAccept = this.IsInputNumeric( (TextBox) sender, 
				this.UIDisplayFromSet(this.UITrimpot), this.UIDisplayFromSet(this.ParentModule.MaxSetpoint), 
				ref dOutput);
			if (!bAccept)
			{
				this.SetTxt.Focus();
				this.SetTxt.Text = this.UIDisplayFromSet(this.UISetpoint).ToString();
			}
			else
			{
				this.UISetpoint = this.UISetFromDisplay(dOutput);
			}
        }

        #endregion

        #region designer

        /// <summary>
        /// Designer container for non-visual components; Dispose releases it only when it exists.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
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

        /// <summary>
        /// Releases designer components on disposal, then lets UserControl dispose the child
        /// controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates and lays out every child control and attaches the handlers above. SetBar gets
        /// Maximum 100 with the default Minimum 0, the range that the setpoint scaling and
        /// SetBar_Scroll work in, and the range radios carry the $NUM text that ApplyConfig fills
        /// in.
        /// </summary>
        private void InitializeComponent()
        {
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
            this.SetTrimpotUnits.Text = "\u00B5A/A";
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
            this.PDRngLowRad.Size = new System.Drawing.Size(101, 17);
            this.PDRngLowRad.TabIndex = 1;
            this.PDRngLowRad.TabStop = true;
            this.PDRngLowRad.Text = "Low ($NUM \u00B5A)";
            this.PDRngLowRad.UseVisualStyleBackColor = true;
            this.PDRngLowRad.CheckedChanged += new System.EventHandler(this.PDRngLowRad_CheckedChanged);
            // 
            // PDRngHighRad
            // 
            this.PDRngHighRad.AutoSize = true;
            this.PDRngHighRad.Location = new System.Drawing.Point(6, 19);
            this.PDRngHighRad.Name = "PDRngHighRad";
            this.PDRngHighRad.Size = new System.Drawing.Size(103, 17);
            this.PDRngHighRad.TabIndex = 0;
            this.PDRngHighRad.TabStop = true;
            this.PDRngHighRad.Text = "High ($NUM \u00B5A)";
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
            this.SetUnits.Text = "\u00B5A";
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
            this.PMonUnits.Text = "\u00B5A";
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
            // LaserDiodeControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.MonitorsGrp);
            this.Controls.Add(this.HardwareSettingsGrp);
            this.Controls.Add(this.ControlGrp);
            this.Name = "LaserDiodeControl";
            this.Size = new System.Drawing.Size(507, 328);
            this.Load += new System.EventHandler(this.LaserDiodeControl_Load);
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
    }
}
