using System;
using System.ComponentModel;
using System.Windows.Forms;

using Fenlerio.UsbKit;

namespace Fenlerio.UsbKit
{
	/// <summary>
	/// SensorEditor is the form which provides our user a mechanism for editing
	/// TempSensor structures.  It allows the user to edit parameters used to convert
	/// resistance to temperature for the various sensor types and to specify the 
	/// name and description of the sensor.
	/// </summary>
	internal partial class SensorEditor : System.Windows.Forms.Form
	{
		/// <summary>
		/// These indexes must match the order the tabs are added to SensorTabs in the designer:
		/// Thermistor, then RTD, then Linear.
		/// </summary>
		private const int THERMISTOR_TAB = 0;
		private const int RTD_TAB = 1;
		private const int LINEAR_TAB = 2;

		private System.Windows.Forms.TabControl SensorTabs;
		private System.Windows.Forms.TabPage ThermistorTab;
		private System.Windows.Forms.GroupBox ThermSHHGrp;
		private System.Windows.Forms.GroupBox ThermConvGrp;
		private System.Windows.Forms.TextBox ThermConvInTxt;
		private System.Windows.Forms.Label ThermCopyLbl;
		private System.Windows.Forms.RadioButton ThermTempUnitsRad;
		private System.Windows.Forms.Button ThermPair3Btn;
		private System.Windows.Forms.Label ThermConvUnitsLbl;
		private System.Windows.Forms.Button ThermPair2Btn;
		private System.Windows.Forms.TextBox ThermConvOutTxt;
		private System.Windows.Forms.Button ThermPair1Btn;
		private System.Windows.Forms.RadioButton ThermResUnitsRad;
		private System.Windows.Forms.Label ThermConvLbl;
		private System.Windows.Forms.Label ThermShhCLbl;
		private System.Windows.Forms.Label ThermShhBLbl;
		private System.Windows.Forms.Label ThermShhALbl;
		private System.Windows.Forms.TextBox ThermShhCTxt;
		private System.Windows.Forms.TextBox ThermShhBTxt;
		private System.Windows.Forms.TextBox ThermShhATxt;
		private System.Windows.Forms.GroupBox ThermRTGrp;
		private System.Windows.Forms.Label ThermRRowLbl;
		private System.Windows.Forms.Label ThermTRowLbl;
		private System.Windows.Forms.Label ThermPair3Lbl;
		private System.Windows.Forms.Label ThermPair2Lbl;
		private System.Windows.Forms.Label ThermPair1Lbl;
		private System.Windows.Forms.TextBox ThermR3;
		private System.Windows.Forms.TextBox ThermT3;
		private System.Windows.Forms.TextBox ThermR2;
		private System.Windows.Forms.TextBox ThermT2;
		private System.Windows.Forms.TextBox ThermR1;
		private System.Windows.Forms.TextBox ThermT1;
		private System.Windows.Forms.TabPage RtdTab;
		private System.Windows.Forms.GroupBox RtdCalGrp;
		private System.Windows.Forms.Label RtdCalBeta2Lbl;
		private System.Windows.Forms.Label RtdCalBeta1Lbl;
		private System.Windows.Forms.Label RtdCal0CLbl;
		private System.Windows.Forms.TextBox RtdCalBeta2Txt;
		private System.Windows.Forms.TextBox RtdCalBeta1Txt;
		private System.Windows.Forms.TextBox RtdCal0CTxt;
		private System.Windows.Forms.GroupBox RtdRTPairGrp;
		private System.Windows.Forms.Label RtdRRowLbl;
		private System.Windows.Forms.Label RtdTRowLbl;
		private System.Windows.Forms.Label RtdPair3Lbl;
		private System.Windows.Forms.Label RtdPair2Lbl;
		private System.Windows.Forms.Label Rtd0CPairLbl;
		private System.Windows.Forms.TextBox RtdR3Txt;
		private System.Windows.Forms.TextBox RtdT3Txt;
		private System.Windows.Forms.TextBox RtdR2Txt;
		private System.Windows.Forms.TextBox RtdT2Txt;
		private System.Windows.Forms.TextBox RtdR1Txt;
		private System.Windows.Forms.TabPage LinearTab;
		private System.Windows.Forms.GroupBox LinearCalGrp;
		private System.Windows.Forms.Label LinearCalOffsetLbl;
		private System.Windows.Forms.Label LinearCalSlopeLbl;
		private System.Windows.Forms.TextBox LinearCalOffsetTxt;
		private System.Windows.Forms.TextBox LinearCalSlopeTxt;
		private System.Windows.Forms.GroupBox LinearRTPairGrp;
		private System.Windows.Forms.Label LinearVRowLbl;
		private System.Windows.Forms.Label LinearTRowLbl;
		private System.Windows.Forms.Label LinearPair2Lbl;
		private System.Windows.Forms.Label LinearPair1Lbl;
		private System.Windows.Forms.TextBox LinearV2Txt;
		private System.Windows.Forms.TextBox LinearT2Txt;
		private System.Windows.Forms.TextBox LinearV1Txt;
		private System.Windows.Forms.TextBox LinearT1Txt;
		private System.Windows.Forms.Button CancelBtn;
		private System.Windows.Forms.Button OkBtn;
		private System.Windows.Forms.TextBox ThermBiasTxt;
		private System.Windows.Forms.Label ThermBiasLbl;
		private System.Windows.Forms.Label ThermBiasUnits;
		private System.Windows.Forms.Label RtdBiasLbl;
		private System.Windows.Forms.Label RtdBiasUnits;
		private System.Windows.Forms.TextBox RtdBiasTxt;
		private System.Windows.Forms.Button ThermConvBtn;
		private System.Windows.Forms.TextBox DescTxt;
		private System.Windows.Forms.TextBox NameTxt;
		private System.Windows.Forms.Label DescLbl;
		private System.Windows.Forms.Label NameLbl;
		private System.Windows.Forms.Label ThermDesc;
		private System.Windows.Forms.Label RtdDesc;
		private System.Windows.Forms.Label LinearDesc;

		/// <summary>
		/// DisplaySensorData displays sensor data in the various sensor type tab sheets.
		/// Regardless of the sensor type, all sensor data is cleared.  Then for the specific
		/// sensor type, the only that sensor type's data is displayed.
		/// </summary>
		protected void DisplaySensorData()
		{
			// Blanks every tab first, so after the switch only the fields of the sensor's own type
			// hold values.
			DisplaySensorNone();
				switch(SensorData.SensorType)
				{
					case SensorTypeEnum.Linear:
						DisplaySensorLinear();
						break;
					case SensorTypeEnum.RTD:
						DisplaySensorRtd();
						break;
					case SensorTypeEnum.Thermistor:
						DisplaySensorThermistor();
						break;
				}
		}

		/// <summary>
		/// Display or hide the objects used to perform temperature <-> resistance conversions.
		/// </summary>
		/// <param name="En">True to show the conversion objects, false to hide them.</param>
		protected void DisplayThermConversion(bool En)
		{
			ThermConvInTxt.Visible = En;
			ThermConvLbl.Visible = En;
			ThermConvOutTxt.Visible = En;
			ThermConvUnitsLbl.Visible = En;
			ThermConvBtn.Visible = En;
			ThermCopyLbl.Visible = En;
			ThermPair1Btn.Visible = En;
			ThermPair2Btn.Visible = En;
			ThermPair3Btn.Visible = En;
		}

		/// <summary>
		/// DisplaySensorNone clears all sensor data.
		/// </summary>
		protected void DisplaySensorNone()
		{
			// Show the name and description.
			NameTxt.Text = SensorData.Name;
			DescTxt.Text = SensorData.Description;

			// Clear the values from the thermistor tab.
			ThermT1.Text = "";
			ThermT2.Text = "";
			ThermT3.Text = "";
			ThermR1.Text = "";
			ThermR2.Text = "";
			ThermR3.Text = "";
			ThermBiasTxt.Text = "";
			DisplayThermConversion(false);
			ThermShhATxt.Text = "";
			ThermShhBTxt.Text = "";
			ThermShhCTxt.Text = "";
			ThermConvInTxt.Text = "";
			ThermConvOutTxt.Text = "";

			// Clear the values from the RTD tab.
			// The RT0 is a constant and can't be changed.
			RtdT2Txt.Text = "";
			RtdT3Txt.Text = "";
			RtdR1Txt.Text = "";
			RtdR2Txt.Text = "";
			RtdR3Txt.Text = "";
			RtdBiasTxt.Text = "";
			RtdCal0CTxt.Text = "";
			RtdCalBeta1Txt.Text = "";
			RtdCalBeta2Txt.Text = "";

			// Clear the values from the Linear tab.
			LinearT1Txt.Text = "";
			LinearT2Txt.Text = "";
			LinearV1Txt.Text = "";
			LinearV2Txt.Text = "";
			LinearCalSlopeTxt.Text = "";
			LinearCalOffsetTxt.Text = "";
		}

		/// <summary>
		/// DisplaySensorLinear displays the TempData as stored in the Linear
		/// pairs and calibration fields.
		/// </summary>
		protected void DisplaySensorLinear()
		{
			// The slope is shown multiplied by 1000. For example, 0.0025 displays as "2.50".
			// LoadLinear and TryToCalculateLinear show it unscaled in "e4" format.
			LinearCalSlopeTxt.Text = (SensorData.Slope * 1000).ToString("N");
			LinearCalOffsetTxt.Text = SensorData.Offset.ToString("N");
			// Changing SelectedIndex in code raises SelectedIndexChanged, which sets
			// TempData.SensorType to match the tab.
			SensorTabs.SelectedIndex = 2;
		}

		/// <summary>
		/// DisplaySensorRtd displays the TempSensor as stored in the RTD
		/// pairs and calibration fields.
		/// </summary>
		protected void DisplaySensorRtd()
		{
			// Needs at least three entries in Pairs. The temperature of the first pair is not
			// shown because it is fixed at 0°C.
			RtdR1Txt.Text = SensorData.Pairs[0].Resistance.ToString("N");
			RtdR2Txt.Text = SensorData.Pairs[1].Resistance.ToString("N");
			RtdT2Txt.Text = SensorData.Pairs[1].Temperature.ToString("N");
			RtdR3Txt.Text = SensorData.Pairs[2].Resistance.ToString("N");
			RtdT3Txt.Text = SensorData.Pairs[2].Temperature.ToString("N");
			// Bias is stored in amps and shown in mA. For example, 0.0015 A displays as "1.50".
			RtdBiasTxt.Text = (SensorData.Bias * 1000).ToString("N");
			RtdCal0CTxt.Text = SensorData.ShhA.ToString("N");
			RtdCalBeta1Txt.Text = SensorData.ShhB.ToString("e4");
			RtdCalBeta2Txt.Text = SensorData.ShhC.ToString("e4");
			SensorTabs.SelectedIndex = 1;
		}

		/// <summary>
		/// DisplaySensorThermistor displays the TempData as stored in the thermistor
		/// pairs, coefficients and calibration fields.
		/// </summary>
		protected void DisplaySensorThermistor()
		{
			ThermR1.Text = SensorData.Pairs[0].Resistance.ToString("N");
			ThermT1.Text = SensorData.Pairs[0].Temperature.ToString("N");
			ThermR2.Text = SensorData.Pairs[1].Resistance.ToString("N");
			ThermT2.Text = SensorData.Pairs[1].Temperature.ToString("N");
			ThermR3.Text = SensorData.Pairs[2].Resistance.ToString("N");
			ThermT3.Text = SensorData.Pairs[2].Temperature.ToString("N");
			ThermShhATxt.Text = SensorData.ShhA.ToString("e4");
			ThermShhBTxt.Text = SensorData.ShhB.ToString("e4");
			ThermShhCTxt.Text = SensorData.ShhC.ToString("e4");
			// Bias is stored in amps and shown in µA. For example, 0.0001 A displays as "100.00".
			ThermBiasTxt.Text = (SensorData.Bias * 1000000).ToString("N");
			SensorTabs.SelectedIndex = 0;
		}

		/// <summary>
		/// Working copy fed by the Leave handlers and the conversion tools. It is written to
		/// SensorData only through the validated text boxes.
		/// </summary>
		protected TempSensor TempData;		// The local sensor values.
		/// <summary>
		/// Must be assigned before the form loads. SensorEditor_Load and every Display and Validate
		/// method dereference it.
		/// </summary>
		public TempSensor SensorData;		// The caller's sensor values.

		/// <summary>
		/// TempData needs to exist before Load. LoadRtd and LoadLinear change the tab, and
		/// SelectedIndexChanged writes TempData.SensorType before those methods replace TempData.
		/// </summary>
		public SensorEditor()
		{
			InitializeComponent();

			// Instantiate TempSensor for local storage.
			TempData = new TempSensor();
		}

		/// <summary>
		/// ValidateSensor retrieves the editor's display contents and performs a validity check.
		/// If the data is valid, it updates the caller's structure with the new data and
		/// returns true, otherwise it returns false.
		/// </summary>
		private bool ValidateSensor()
		{
			// Stays false if SelectedIndex matches none of the three tab constants, so OK is then
			// refused.
			bool Valid = false;
			string Name = NameTxt.Text.Trim();

			// Check the name.
			if(Name.Length == 0)
			{
				return ShowError("Please specify a name for this sensor.");
			}

			// Get the description.
			string Desc = DescTxt.Text.Trim();

			// Covers exceptions thrown while the helpers and IsSensorValid run, such as one from
			// InvertForSHH.
			try
			{
				// Determine which tab the editor is in so that we can validate
				// the appropriate fields in the structure.
				switch(SensorTabs.SelectedIndex)
				{
					case THERMISTOR_TAB:
						Valid = ValidateThermistor();
						break;
					case RTD_TAB:
						Valid = ValidateRtd();
						break;
					case LINEAR_TAB:
						Valid = ValidateLinear();
						break;
				}

				// The helpers have already told the user why the data was refused.
				if(!Valid)
				{
					return false;
				}

				// Make sure we are left with a valid sensor after operating
				// on the user input.
				if(!SensorData.IsSensorValid())
				{
					// The RTD and Linear helpers have already written type and values into SensorData
					// at this point. Returning false leaves those values in the caller's sensor.
					MessageBox.Show(this, "The sensor configuration data specified is not valid.  Please review the specified data and try again.",
						"Sensor Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					return false;
				}
			}
			catch(Exception ex)
			{
				// Inform the user.
				string Msg = String.Format("The following error occurred while attempting to validate the" + 
					" sensor configuration specified:\n\n{0}\n\nPlease check the sensor configuration data and" +
					" try again.", ex.Message);
				MessageBox.Show(this, Msg, "Sensor Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return false;
			}

			// If we are still here, the data is valid so set it in the caller's structure.
			if(Valid)
			{
				// Name and description are only copied once the type-specific data has been
				// accepted.
				SensorData.Name = Name;
				SensorData.Description = Desc;
			}

			return Valid;
		}

		/// <summary>
		/// ValidateThermistor ensures that we have all of the pair data entered and that
		/// we have valid pair data before checking the bias current.
		/// </summary>

		private bool ValidateThermistor()
		{
			// The pairs are parsed into a new array, so SensorData.Pairs is untouched unless all
			// six fields parse.
			bool Valid = false;				// A validity flag.

			// Create a local copy of the pair array for data validation
			RTPair[] LP = new RTPair[3]{new RTPair(),new RTPair(),new RTPair()};

			/* We should have six numeric values from the thermistor tab:
			 * the temperatures T1, T2 and T3 and the resistances R1, R2 and R3.
			 */
			
			// Check that we can convert each value into a numeric
			if(GetNumericField(ThermT1.Text,out LP[0].Temperature,true) &&
				GetNumericField(ThermR1.Text,out LP[0].Resistance,true))
			{
				if(GetNumericField(ThermT2.Text,out LP[1].Temperature,true) &&
					GetNumericField(ThermR2.Text,out LP[1].Resistance,true))
				{
					if(GetNumericField(ThermT3.Text,out LP[2].Temperature,true) &&
						GetNumericField(ThermR3.Text,out LP[2].Resistance,true))
					{
						Valid = true;
					}
				}
			}

			// We must have three valid pairs of data to continue because we're
			// about to use all 6 values to calibrate the 3 parameters for
			// this thermistor.
			if(Valid == false)
			{
				MessageBox.Show("Please specify the resistance/temperature pairs for this thermistor.  If you are \nspecifying the Steinhart-Hart coefficients please select three temperature or resistance\npoints within which the thermistor will operate.",
					"Data Required", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return false;
			}

			// Validate the bias current
			double Bias;
			if(!GetNumericField(ThermBiasTxt.Text,out Bias,true))
			{
				return ShowError("Please specify the thermistor bias current.");
			}
			// The box is in µA and the sensor stores amps. For example, 100 µA becomes 0.0001 A.
			Bias /= 1000000;	// Convert us->A.


			// Otherwise, store the pairs and bias current in the caller's structure
			// and compute the Steinhart-Hart coefficients from the pairs.
			SensorTypeEnum OldType = SensorData.SensorType;
			RTPair[] OldPairs = SensorData.Pairs;
			double OldBias = SensorData.Bias;
			double OldA = SensorData.ShhA, OldB = SensorData.ShhB, OldC = SensorData.ShhC;
			SensorData.SensorType = SensorTypeEnum.Thermistor;
			// Replaces the caller's array reference with the local one rather than copying into
			// it.
			SensorData.Pairs = LP;
			SensorData.Bias = Bias;
			// Type, pairs, bias and coefficients are put back when the fit or the validity check
			// fails.
			bool Fitted = false;
			try
			{
				Fitted = SensorData.InvertForSHH() && SensorData.IsSensorValid();
			}
			finally
			{
				if(!Fitted)
				{
					SensorData.SensorType = OldType;
					SensorData.Pairs = OldPairs;
					SensorData.Bias = OldBias;
					SensorData.ShhA = OldA;
					SensorData.ShhB = OldB;
					SensorData.ShhC = OldC;
				}
			}
			if(!Fitted)
			{
				MessageBox.Show(this, "The sensor configuration data specified is not valid.  Please review the specified data and try again.",
					"Sensor Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
			return Fitted;
		}

		/// <summary>
		/// ValidateRtd checks the calibration parameters and the bias current and
		/// sets the data in the caller's structure.
		/// </summary>
		private bool ValidateRtd()
		{
			bool Valid = false;				// Our return value.

			/* We should have three numeric values from the calibration text boxes:
			 * RtdCal0CTxt (resistance at 0°C), RtdCalBeta1Txt (Beta1) and
			 * RtdCalBeta2Txt (Beta2).
			 */
			double RCCal0 = 0.0, RCCalBeta1 = 0.0, RCCalBeta2 = 0.0;

			// Only the three coefficients are read here. The RTD pair boxes are not part of this
			// check.
			if(GetNumericField(RtdCal0CTxt.Text,out RCCal0,true) &&
				GetNumericField(RtdCalBeta1Txt.Text,out RCCalBeta1,true) &&
				GetNumericField(RtdCalBeta2Txt.Text,out RCCalBeta2,true))
			{
				Valid = true;
			}

			// We must have three valid values to continue.
			if(Valid == false)
			{
				return ShowError("Please ensure that you have specified either the Callendar-Van Dusen coefficients\n(Resistance at 0°C, Beta 1 and Beta 2) or have specified the Resistance at 0°C and\ntwo other temperature/resistance pairs.");
			}

			// Validate the bias current
			double Bias;
			if(!GetNumericField(RtdBiasTxt.Text,out Bias,true))
			{
				return ShowError("Please specify the RTD bias current.");
			}
			// The box is in mA and the sensor stores amps. For example, 1.5 mA becomes 0.0015 A.
			Bias /= 1000;	// Convert mA->A.

			// Otherwise, store the resistance at 0°C, Beta1 and Beta2 in the caller's structure.
			SensorData.SensorType = SensorTypeEnum.RTD;
			// For an RTD, ShhA, ShhB and ShhC hold R at 0°C, Beta 1 and Beta 2.
			SensorData.ShhA = RCCal0;
			SensorData.ShhB = RCCalBeta1;
			SensorData.ShhC = RCCalBeta2;
			// Update the Rtd Bias current.
			SensorData.Bias = Bias;
			return true;
		}

		/// <summary>
		/// ValidateLinear checks the linear tab's text boxes for valid
		/// calibration information.  If valid calibration information
		/// has been entered, it sets the calibration structure in the
		/// caller's TempSensor instance, otherwise it shows an error.
		/// </summary>
		private bool ValidateLinear()
		{
			// Validate the linear calibration information.
			double Slope;
			// A blank slope is accepted as 0 because true is passed for an empty field.
			if(!GetNumericField(LinearCalSlopeTxt.Text,out Slope,true))
			{
				return ShowError("Please specify the slope for this linear sensor.");
			}

			double Offset;
			// Passing false makes a blank offset fail, unlike the slope.
			if(!GetNumericField(LinearCalOffsetTxt.Text,out Offset,false))
			{
				return ShowError("Please specify the offset for this linear sensor.");
			}

			// Otherwise, store the slope and offset in the caller's structure.
			SensorData.SensorType = SensorTypeEnum.Linear;
			SensorData.Slope = Slope;
			SensorData.Offset = Offset;
			return true;
		}

		/// <summary>
		/// ShowError is a convenience function for outputting a consistently
		/// formatted error message.
		/// </summary>
		protected bool ShowError(string Msg)
		{
			MessageBox.Show(Msg, "Input Data", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			return false;
		}

		/// <summary>
		/// GetNumericField returns a string as a double and true if the parameter was a
		/// valid number, or false otherwise.  If the string length is 0, Num is set to 0.0
		/// and NonZero is returned.
		/// </summary>
		/// <param Name="Str">The string to convert to a numeric value.</param>
		/// <param Name="Num">The return value.</param>
		/// <param Name="NonZero">The value returned when the string is empty.</param>
		protected bool GetNumericField(string Str,out double Num,bool NonZero)
		{
			// Strip the string
			string NewStr = Str.Trim();

			// The output parameter shoudl always be defined.
			Num = 0.0;

			// Make sure we have something to convert.
			if(NewStr.Length == 0)
			{
				// A blank or all-space field yields 0.0 and returns NonZero. Callers passing true
				// accept a blank field as zero. Callers passing false reject it.
				return NonZero;
			}

			// Parses with the current culture and accepts group separators, so text written with
			// "N", such as "1,234.00", reads back. On failure Num becomes 0.
			return Double.TryParse(NewStr,out Num);
		}

		/// <summary>
		/// LoadThermistor prepares our TempData member, and the display, for editing
		/// a thermistor temperature sensor.
		/// </summary>
		private void LoadThermistor()
		{
			// Switch to the thermistor tab.
			SensorTabs.SelectedIndex = THERMISTOR_TAB;

			// Set the Pair display
			ThermT1.Text = SensorData.Pairs[0].Temperature.ToString("N");
			ThermT2.Text = SensorData.Pairs[1].Temperature.ToString("N");
			ThermT3.Text = SensorData.Pairs[2].Temperature.ToString("N");
			// Resistances use "e4" here, while DisplaySensorThermistor uses "N" for the same
			// fields.
			ThermR1.Text = SensorData.Pairs[0].Resistance.ToString("e4");
			ThermR2.Text = SensorData.Pairs[1].Resistance.ToString("e4");
			ThermR3.Text = SensorData.Pairs[2].Resistance.ToString("e4");

			// Set the coefficients display
			ThermShhATxt.Text = SensorData.ShhA.ToString("e4");
			ThermShhBTxt.Text = SensorData.ShhB.ToString("e4");
			ThermShhCTxt.Text = SensorData.ShhC.ToString("e4");

			// Set the bias current
			ThermBiasTxt.Text = (SensorData.Bias * 1000000).ToString("N");

			// Set the local values.
			TempData = TempSensor.CreateSensor(SensorData.Pairs, SensorData.Bias, SensorData.Name, SensorData.Description);
		}

		/// <summary>
		/// LoadRtd prepares our TempData member, and the display, for editing an RTD
		/// temperature sensor.
		/// </summary>
		private void LoadRtd()
		{
			// Switch to the RTD tab.
			SensorTabs.SelectedIndex = RTD_TAB;

			// Set the coefficients we have
			RtdCal0CTxt.Text = SensorData.ShhA.ToString("N");
			RtdCalBeta1Txt.Text = SensorData.ShhB.ToString("e4");
			RtdCalBeta2Txt.Text = SensorData.ShhC.ToString("e4");

			// Set the bias current
			RtdBiasTxt.Text = (SensorData.Bias * 1000).ToString("N");

			// Set the local values.
			TempData = TempSensor.CreateSensor(SensorData.ShhA,SensorData.ShhB,SensorData.ShhC,SensorData.Bias,SensorData.Name,SensorData.Description);
		}

		/// <summary>
		/// LoadLinear prepares our TempData member, and the display, for editing a
		/// linear pseudo temperature sensor.
		/// </summary>
		private void LoadLinear()
		{
			SensorTabs.SelectedIndex = LINEAR_TAB;
			// Shown unscaled, unlike DisplaySensorLinear, which multiplies by 1000.
			LinearCalSlopeTxt.Text = SensorData.Slope.ToString("e4");
			LinearCalOffsetTxt.Text = SensorData.Offset.ToString("N");
			// TempData is rebuilt from the caller's values after the tab switch. Anything the
			// tab-change handler set on the old TempData is replaced.
			TempData = TempSensor.CreateSensor(SensorData.Slope,SensorData.Offset,SensorData.Name,SensorData.Description);
		}

		/// <summary>
		/// SensorEditor_Load handles the Load event.  It uses the sensor type data to
		/// determine what tab should be displayed and prepares the TempData structure
		/// and display the values of the sensor structure.
		/// </summary>
		private void SensorEditor_Load(object sender, EventArgs e)
		{
			// Load the description fields.
			DescTxt.Text = SensorData.Description;
			// DisplaySensorNone sets these two fields again straight after.
			NameTxt.Text = SensorData.Name;

			// Clear all local display fields.
			DisplaySensorNone();

			// Prepare the local structure and display anything
			// supported by the current data.
			switch(SensorData.SensorType)
			{
				case SensorTypeEnum.Thermistor:
					LoadThermistor();
					break;
				case SensorTypeEnum.RTD:
					LoadRtd();
					break;
				case SensorTypeEnum.Linear:
					LoadLinear();
					break;
				case SensorTypeEnum.None:
					// A sensor with no type yet opens on the thermistor tab.
					LoadThermistor();
					break;
				default:
					break;
			}
		}

		/// <summary>
		/// SensorTabs_SelectedIndexChanged gaurds access to the tabs in the
		/// tab control because some users will want the ability to change
		/// sensor type.  It just looks at the user's selection and sets the
		/// sensor type appropriately.
		/// </summary>
		private void SensorTabs_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Only the working copy follows the tab. SensorData.SensorType changes only when OK
			// passes validation on that tab.
			switch(SensorTabs.SelectedIndex)
			{
				case THERMISTOR_TAB:
					TempData.SensorType = SensorTypeEnum.Thermistor;
				break;
				case RTD_TAB:
					TempData.SensorType = SensorTypeEnum.RTD;
					break;
				case LINEAR_TAB:
					TempData.SensorType = SensorTypeEnum.Linear;
					break;
			}
		}

		/// <summary>
		/// OkBtn_Click handles the Click event of the user interface's OK button.
		/// It validates the current temperature sensor data and retrieves the
		/// name and description fields.
		/// 
		/// If the data is valid, it set's the DialogResult member to OK:  indicating
		/// that we have saved the caller's TempSensor structure and do not need more
		/// user input.
		/// </summary>
		private void OkBtn_Click(object sender, EventArgs e)
		{
			// On failure DialogResult stays unset, so the modal dialog remains open. Cancel closes
			// through its own DialogResult without validating.
			if(ValidateSensor())
			{
				DialogResult = DialogResult.OK;
			}
		}

		/// <summary>
		/// TryToCalculateRSHH reads the three temperature/resistance pairs and, if
		/// they are all valid, computes the Steinhart-Hart coefficients using
		/// InvertForSHH and displays them.
		/// </summary>
		private void TryToCalculateRSHH()
		{
			// Pair 1
			if(!GetNumericField(ThermT1.Text,out TempData.Pairs[0].Temperature,false)) return;
			// Temperatures are passed false, so they must be non-blank. Resistances are passed
			// true, so a blank one reads as 0. Any failure returns silently, but the fields parsed
			// before it have already been written into TempData.Pairs.
			if(!GetNumericField(ThermR1.Text,out TempData.Pairs[0].Resistance,true)) return;
			// Pair 2
			if(!GetNumericField(ThermT2.Text,out TempData.Pairs[1].Temperature,false)) return;
			if(!GetNumericField(ThermR2.Text,out TempData.Pairs[1].Resistance,true)) return;
			// Pair 3
			if(!GetNumericField(ThermT3.Text,out TempData.Pairs[2].Temperature,false)) return;
			if(!GetNumericField(ThermR3.Text,out TempData.Pairs[2].Resistance,true)) return;

			// We have the data in our temporary structure, so force the
			// sensor type to thermistor so we can call InvertForSHH.
			TempData.SensorType = SensorTypeEnum.Thermistor;
			// Compute the SH coefficients and display them.
			if(TempData.InvertForSHH() == true)
			{
				// The coefficient boxes keep their old text when InvertForSHH returns false.
				ThermShhATxt.Text = TempData.ShhA.ToString("e4");
				ThermShhBTxt.Text = TempData.ShhB.ToString("e4");
				ThermShhCTxt.Text = TempData.ShhC.ToString("e4");
			}
		}

		/// <summary>
		/// ThermSetPair handles any Pair button click by computing the pair's
		/// paramaters based on the active conversion parameters and assigning
		/// it to the specified text boxes.
		/// </summary>
		/// <param name="t">The text box receiving the temperature.</param>
		/// <param name="r">The text box receiving the resistance.</param>
		private bool ThermSetPair(TextBox t,TextBox r)
		{
			// Copies the text already in the conversion boxes; nothing is recomputed. Which box is
			// the resistance depends on the checked radio button. The result is ignored by the
			// Pair buttons.
			double Temp;
			double Res;
			string ConversionErr = "Please perform a valid conversion before adding the pair.";

			// Check the resistance/temperature conversion data.
			if(ThermResUnitsRad.Checked)
			{
				// Get the input value for conversion
				if(!GetNumericField(ThermConvInTxt.Text,out Res,true))
				{
					return ShowError(ConversionErr);
				}
				// Get the converted value
				if(!GetNumericField(ThermConvOutTxt.Text,out Temp,false))
				{
					return ShowError(ConversionErr);
				}
			}
			else if(ThermTempUnitsRad.Checked)
			{
				// Get the input value for conversion
				if(!GetNumericField(ThermConvInTxt.Text,out Temp,false))
				{
					return ShowError(ConversionErr);
				}
				// Get the converted value
				if(!GetNumericField(ThermConvOutTxt.Text,out Res,true))
				{
					return ShowError(ConversionErr);
				}
			}
			else
			{
				// Inform the user that they should select a conversion option.
				MessageBox.Show("Please select a conversion type to perform.");
				return false;
			}


			// Setting Text does not raise Leave, so the coefficients are not recomputed until one
			// of the pair boxes loses focus.
			t.Text = Temp.ToString("N");
			r.Text = Res.ToString("e4");
			return true;
		}

		/// <summary>
		/// Each of the six pair boxes retries the fit on leaving, so the coefficients update once
		/// all six parse.
		/// </summary>
		private void ThermT1_Leave(object sender, EventArgs e)
		{
			TryToCalculateRSHH();
		}

		private void ThermR1_Leave(object sender, EventArgs e)
		{
			TryToCalculateRSHH();
		}

		private void ThermT2_Leave(object sender, EventArgs e)
		{
			TryToCalculateRSHH();
		}

		private void ThermR2_Leave(object sender, EventArgs e)
		{
			TryToCalculateRSHH();
		}

		private void ThermT3_Leave(object sender, EventArgs e)
		{
			TryToCalculateRSHH();
		}

		private void ThermR3_Leave(object sender, EventArgs e)
		{
			TryToCalculateRSHH();
		}

		private void ThermTempUnitsRad_CheckedChanged(object sender, EventArgs e)
		{
			if(ThermTempUnitsRad.Checked)
			{
				DisplayThermConversion(true);
				// Clear the text boxes
				ThermConvInTxt.Text = "";
				// Clearing both boxes when the direction changes keeps a stale result from being
				// copied into a pair under the wrong units.
				ThermConvOutTxt.Text = "";
				// Update any data
				ThermConvUnitsLbl.Text = "Ω";
				ThermConvBtn.Enabled = true;
			}
		}

		private void ThermResUnitsRad_CheckedChanged(object sender, EventArgs e)
		{
			if(ThermResUnitsRad.Checked)
			{
				DisplayThermConversion(true);
				// Clear the text boxes
				ThermConvInTxt.Text = "";
				ThermConvOutTxt.Text = "";
				// Update any data
				ThermConvUnitsLbl.Text = "°C";
				// A resistance input converts to °C.
				ThermConvBtn.Enabled = true;
			}
		}

		/// <summary>
		/// ThermConvBtn_Click handles a button click on the thermistor
		/// conversion button.  It checks which resistance/temperature
		/// conversion direction we are going in and checks to make sure
		/// that we have a conversion input value for that conversion.  It then
		/// performs the conversion and populates the output value.
		/// </summary>
		private void ThermConvBtn_Click(object sender, EventArgs e)
		{
			double TValue, RValue, OutValue;
			string ConvertStr;

			if(ThermResUnitsRad.Checked)
			{
				if(!GetNumericField(ThermConvInTxt.Text,out RValue,true))
				{
					ShowError("Please specify an input resistance.");
					return;
				}
				// Uses TempData's coefficients. These come from the last successful fit or from
				// values typed into the coefficient boxes.
				OutValue = TempData.SHHResToTemp(RValue);
				ConvertStr = "e4";
			}
			else if(ThermTempUnitsRad.Checked)
			{
				if(!GetNumericField(ThermConvInTxt.Text,out TValue,false))
				{
					ShowError("Please specify an input temperature.");
					return;
				}
				OutValue = TempData.SHHTempToRes(TValue);
				ConvertStr = "N";
			}
			else
			{
				MessageBox.Show("Please specify a conversion type to perform.","Conversion Type",
					MessageBoxButtons.OK,MessageBoxIcon.Exclamation);
				return;
			}

			// Populate the output window.
			ThermConvOutTxt.Text = OutValue.ToString(ConvertStr);
		}

		private void ThermPair1Btn_Click(object sender, EventArgs e)
		{
			ThermSetPair(ThermT1,ThermR1);
		}

		private void ThermPair2Btn_Click(object sender, EventArgs e)
		{
			ThermSetPair(ThermT2,ThermR2);
		}

		private void ThermPair3Btn_Click(object sender, EventArgs e)
		{
			ThermSetPair(ThermT3,ThermR3);
		}

		/// <summary>
		/// ThermShhATxt_Leave checks the SHH A text box and if the user
		/// changed the value sets the local structure to the change.
		/// </summary>
		private void ThermShhATxt_Leave(object sender, EventArgs e)
		{
			// On a failed parse the out argument has already been set to 0. TempData.ShhA is then
			// 0, and the box is refilled with that.
			if(!GetNumericField(ThermShhATxt.Text,out TempData.ShhA,true))
			{
				ShowError("Please specify a numeric value for the Steinhart-Hart A coefficient.");
				ThermShhATxt.Text = TempData.ShhA.ToString("e4");
				ThermShhATxt.Focus();
			}
		}

		/// <summary>
		/// ThermShhBTxt_Leave checks the SHH B text box and if the user
		/// changed the value sets the local structure to the change.
		/// </summary>
		private void ThermShhBTxt_Leave(object sender, EventArgs e)
		{
			if(!GetNumericField(ThermShhBTxt.Text,out TempData.ShhB,true))
			{
				ShowError("Please specify a numeric value for the Steinhart-Hart B coefficient.");
				ThermShhBTxt.Text = TempData.ShhB.ToString("e4");
				ThermShhBTxt.Focus();
			}
		}

		/// <summary>
		/// ThermShhCTxt_Leave checks the SHH C text box and if the user
		/// changed the value sets the local structure to the change.
		/// </summary>
		private void ThermShhCTxt_Leave(object sender, EventArgs e)
		{
			if(!GetNumericField(ThermShhCTxt.Text,out TempData.ShhC,true))
			{
				ShowError("Please specify a numeric value for the Steinhart-Hart C coefficient.");
				ThermShhCTxt.Text = TempData.ShhC.ToString("e4");
				ThermShhCTxt.Focus();
			}
		}

		private void ThermBiasTxt_Leave(object sender, EventArgs e)
		{
			// Make sure that the value is numeric, then convert uA->A.
			if(!GetNumericField(ThermBiasTxt.Text,out TempData.Bias,true))
			{
				MessageBox.Show("Please specify a numeric thermistor bias current.","Bias Current Error",
					MessageBoxButtons.OK,MessageBoxIcon.Exclamation);
				// TempData.Bias is 0 after a failed parse, so this shows 0.00 rather than the
				// earlier current.
				ThermBiasTxt.Text = (TempData.Bias * 1000000).ToString("N");
				ThermBiasTxt.Focus();
				return;
			}
			// The box is in µA and TempData stores amps. For example, 250 becomes 0.00025.
			TempData.Bias = TempData.Bias / 1000000;
		}

		/// <summary>
		/// TryToCalculateRCVD reads the RTD resistance at 0°C and the two other
		/// temperature/resistance pairs into the local structure.
		/// </summary>
		private void TryToCalculateRCVD()
		{
			// Pair 1 has to have a resistance
			if(!GetNumericField(RtdR1Txt.Text,out TempData.Pairs[0].Resistance,true)) return;
			// Pair 2
			if(!GetNumericField(RtdT2Txt.Text,out TempData.Pairs[1].Temperature,true)) return;
			// Pair temperatures here are passed true, so a blank one reads as 0°C.
			if(!GetNumericField(RtdR2Txt.Text,out TempData.Pairs[1].Resistance,true)) return;
			// Pair 3
			if(!GetNumericField(RtdT3Txt.Text,out TempData.Pairs[2].Temperature,true)) return;
			if(!GetNumericField(RtdR3Txt.Text,out TempData.Pairs[2].Resistance,true)) return;

			// We have the pairs; the first pair is the resistance at 0°C,
			// so set its temperature to 0.
			TempData.Pairs[0].Temperature = 0;
		}

		private void RtdR1Txt_Leave(object sender, EventArgs e)
		{
			TryToCalculateRCVD();
		}

		private void RtdT2Txt_Leave(object sender, EventArgs e)
		{
			TryToCalculateRCVD();
		}

		private void RtdR2Txt_Leave(object sender, EventArgs e)
		{
			TryToCalculateRCVD();
		}

		private void RtdT3Txt_Leave(object sender, EventArgs e)
		{
			TryToCalculateRCVD();
		}

		private void RtdR3Txt_Leave(object sender, EventArgs e)
		{
			TryToCalculateRCVD();
		}

		private void RtdCal0CTxt_Leave(object sender, EventArgs e)
		{
			// Change the structure value.
			if(!GetNumericField(RtdCal0CTxt.Text,out TempData.ShhA,true))
			{
				// Inform the user.
				ShowError("Please specify a numeric resistance at 0°C value.");
				// Switch back to the ShhA.
				RtdCal0CTxt.Text = TempData.ShhA.ToString("N");
				RtdCal0CTxt.Focus();
			}
		}

		private void RtdCalBeta1Txt_Leave(object sender, EventArgs e)
		{
			// Change the structure value.
			if(!GetNumericField(RtdCalBeta1Txt.Text,out TempData.ShhB,true))
			{
				// Inform the user.
				ShowError("Please specify a numeric beta 1 value.");
				// Switch back to the ShhB.
				RtdCalBeta1Txt.Text = TempData.ShhB.ToString("e4");
				RtdCalBeta1Txt.Focus();
			}
		}

		private void RtdCalBeta2Txt_Leave(object sender, EventArgs e)
		{
			// Change the structure value.
			if(!GetNumericField(RtdCalBeta2Txt.Text,out TempData.ShhC,true))
			{
				// Inform the user.
				ShowError("Please specify a numeric beta 2 value.");
				// Switch back to the ShhC.
				RtdCalBeta2Txt.Text = TempData.ShhC.ToString("e4");
				RtdCalBeta2Txt.Focus();
			}
		}

		private void RtdBiasTxt_Leave(object sender, EventArgs e)
		{
			// Make sure that the value is numeric, then convert mA->A.
			if(!GetNumericField(RtdBiasTxt.Text,out TempData.Bias,true))
			{
				MessageBox.Show("Please specify a numeric RTD bias current.","Bias Current Error",
					MessageBoxButtons.OK,MessageBoxIcon.Exclamation);
				// TempData.Bias is 0 after a failed parse, so this shows 0.00.
				RtdBiasTxt.Text = (TempData.Bias * 1000).ToString("N");
				RtdBiasTxt.Focus();
				return;
			}
			// The box is in mA and TempData stores amps. For example, 2 becomes 0.002.
			TempData.Bias = TempData.Bias / 1000;
		}

		private void TryToCalculateLinear()
		{
			// The voltage goes into the Resistance field of each pair. All four values must be
			// non-blank before InvertForLinear runs.
			if(!GetNumericField(LinearV1Txt.Text,out TempData.Pairs[0].Resistance,false)) return;
			if(!GetNumericField(LinearT1Txt.Text,out TempData.Pairs[0].Temperature,false)) return;
			if(!GetNumericField(LinearV2Txt.Text,out TempData.Pairs[1].Resistance,false)) return;
			if(!GetNumericField(LinearT2Txt.Text,out TempData.Pairs[1].Temperature,false)) return;

			if(TempData.InvertForLinear() == false)
			{
				return;
			}

			// Display the computed slope and offset.
			LinearCalSlopeTxt.Text = TempData.Slope.ToString("e4");
			// The slope is shown in "e4" format just above, without the 1000 scaling used in
			// DisplaySensorLinear.
			LinearCalOffsetTxt.Text = TempData.Offset.ToString("N");
		}

		private void LinearT1Txt_Leave(object sender, EventArgs e)
		{
			TryToCalculateLinear();
		}

		private void LinearV1Txt_Leave(object sender, EventArgs e)
		{
			TryToCalculateLinear();
		}

		private void LinearT2Txt_Leave(object sender, EventArgs e)
		{
			TryToCalculateLinear();
		}

		private void LinearV2Txt_Leave(object sender, EventArgs e)
		{
			TryToCalculateLinear();
		}

		private void LinearCalSlopeTxt_Leave(object sender, EventArgs e)
		{
			if(!GetNumericField(LinearCalSlopeTxt.Text,out TempData.Slope,false))
			{
				// Inform the user.
				ShowError("Please specify a numeric value for the slope.");
				// Switch back to the stored slope.
				LinearCalSlopeTxt.Text = TempData.Slope.ToString("N");
				LinearCalSlopeTxt.Focus();
			}
		}

		private void LinearCalOffsetTxt_Leave(object sender, EventArgs e)
		{
			if(!GetNumericField(LinearCalOffsetTxt.Text,out TempData.Offset,false))
			{
				// Inform the user.
				ShowError("Please specify a numeric value for the offset.");
				// Switch back to the stored offset.
				LinearCalOffsetTxt.Text = TempData.Offset.ToString("N");
				LinearCalOffsetTxt.Focus();
			}
		}
	}
}
