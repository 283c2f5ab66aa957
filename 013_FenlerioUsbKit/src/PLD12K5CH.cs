/*
 * Wraps a laser driver as a DeviceView. It holds six I/O resources (a setpoint output, three
 * analog monitors, a limit flag and an enable output) and two PLD12K5CHConfig instances: one live
 * and one scratch. ValidateConfig parses and checks incoming XML into the scratch copy.
 * ApplyValidatedConfig then hands that copy to the control built by GetControl, and
 * GetConfigDocument writes the live copy back out as XML. Property setters push live-config values
 * to the I/O nodes, while StartIO reads, converts and smooths the monitor inputs on each call and
 * asks the view to redraw. GetControl must run before the apply, reset and StartIO paths, since
 * they all call into View.
 */
namespace Fenlerio.UsbKit
{
	using System;
	using System.Xml;
	using System.Collections.Generic;
    using System.Windows.Forms;
	using System.Globalization;
	using System.Resources;
    using System.Reflection;
	using System.Drawing;
	using System.IO;
	using System.Xml.Schema;


    public class PLD12K5CH : DeviceView
    {

		#region "Storage"

        /// <summary>
		/// Default value for the IoFilter scale factor.
		/// </summary>
		private const int DEFAULT_FILTER_SCALE = 4;

		/// Driver Constants
		public const double ILD_MAX = 12.5;
		/// <summary>
		/// ILD_MAX and SETV_MAX are the two ends of the linear map used by CurrentToRawSet and
		/// RawSetToCurrent, and SETV_MAX also caps the physical setpoint output.
		/// </summary>
		public const double SETV_MAX = 5.0;

		/// Default hardware parameters
		protected const double RSENSE = 0.100;
		protected const double AV_IMON = 1.980;

		private const String DEVICE_CLASS = "http://www.soldanor.com/schema/prod/PLD12K5ch-1.0";

		private const string IMAGE_LARGE = "Fenlerio.UsbKit.PLD-CH-USB-large4.png";
		private const string IMAGE_SMALL = "Fenlerio.UsbKit.PLD-CH-USB4.png";

		/// <summary>
		/// Scratch config filled by ValidateConfig; it is created once and reused, so an element
		/// missing from a later XML keeps whatever an earlier parse left in that field.
		/// </summary>
		private PLD12K5CHConfig ConfigTemp = null;
		/// <summary>
		/// Live config read and written by the public properties and serialised by
		/// GetConfigDocument.
		/// </summary>
		private PLD12K5CHConfig ConfigActive = null;

        /// <summary>
        /// Set only by GetControl; ResetConfigToDefault, ApplyValidatedConfig and StartIO all call
        /// through it.
        /// </summary>
        private PLD12K5CHCtl View;

		/// <summary>
		/// True only between a successful ValidateConfig and the next ApplyValidatedConfig, which
		/// clears it so the scratch config cannot be applied a second time without revalidating.
		/// </summary>
		private bool HasTempBeenValidated = false;
		
		/// Instrument data
		public bool m_Interlock = false;

		private LResource m_Setpoint;
		private LResource m_IMon;
		private LResource m_PMon;
		private LResource m_LMon;
		private LResource m_LimitStatus;
		private LResource m_Enable;

		/// <summary>
		/// Set by the FeedbackMode setter and cleared by each read of HasDisplayChanged.
		/// </summary>
		private bool m_HasDisplayChanged = false;
		private bool m_LockDataDimensions = false;

		#endregion

		#region "Public Methods"

		/// <summary>
		/// Converts photodiode photocurrent into laser power
		/// <para>
		/// Applies the power transfer function loaded from Config.
		/// </para>
		/// </summary>
		/// <param name="Current">Current from the photodiode.</param>
		/// <returns>Performed measurement.</returns>
		public double CurrentToPower(double Current)
		{
			// Multiplies by the live transfer function and rounds to three decimals, e.g. 250 with
			// a factor of 0.02 gives 5.0.
			return Math.Round(Current * PDTransferFunction, 3);
		}

		/// <summary>
		/// Converts laser power into photodiode photocurrent.
		/// <para>
		/// Applies the power transfer function loaded from Config.
		/// </para>
		/// </summary>
		/// <param name="Power">Laser power</param>
		/// <returns>Photodiode current</returns>
		public double PowerToCurrent(double Power)
		{
			// Inverse of CurrentToPower: divides by the same factor, which the PDTransferFunction
			// setter refuses to set at or below zero.
			return Math.Round(Power / PDTransferFunction, 3);
		}

		/// <summary>
		/// Converts power into the raw representation of power.
		/// </summary>
		/// <param name="Power"></param>
		/// <param name="pdr"></param>
		/// <returns></returns>
		public double PowerToRaw(double Power, PLD12K5CHPDRange pdr)
		{
			// Full scale is 5000 for the 5 mA range and 500 for any other range, so 100 on the 5
			// mA range gives 100 * 5000 / 1e6 = 0.5.
			double seFS = (int)pdr == (int)PLD12K5CHPDRange.PDRange5mA ? 5000.0 : 500.0;
			return Math.Round((Power * seFS) / 1.0e6, 3);
		}

		public double RawToPower(double Raw, PLD12K5CHPDRange pdr)
		{
			double seFS = (int)pdr == (int)PLD12K5CHPDRange.PDRange5mA ? 5000.0 : 500.0;
			// Inverse of PowerToRaw before rounding: raw 0.5 on the 5 mA range gives 1e6 * 0.5 /
			// 5000 = 100.
			return Math.Round((1.0e6 * Raw) / seFS, 3);
		}

		public double CurrentToRawSet(double Current)
		{
			// Linear map from 0..ILD_MAX to 0..SETV_MAX, so 2.5 gives 5 * 2.5 / 12.5 = 1.0.
			return Math.Round((SETV_MAX * Current) / ILD_MAX, 3);
		}

		public double RawSetToCurrent(double Raw)
		{
			// Reverses CurrentToRawSet: 1.0 maps back to 1.0 * 12.5 / 5 = 2.5.
			return Math.Round((Raw * ILD_MAX) / SETV_MAX, 3);
		}

		public double MaxSetpoint
		{
			// Depends on the live feedback mode and PD range, so it changes whenever either of
			// them is set.
			get { return ConfigActive.MaxSetpoint; }
		}

		/// <summary>
		/// Returns units to be used for setpoint.
		/// <para>
		/// Amps(12.5A) or microamps (500uA)
		/// </para>
		/// </summary>
		public string SetpointUnits
		{
			get
			{
				// Matches MaxSetpoint: the current-mode limit is in amps, while the power-mode
				// limits of 500 or 5000 are in microamps.
				if (FeedbackMode == LaserFeedbackModeEnum.LaserModeCurrent)
					return "A";
				else
					return "\u00B5A";
			}
		}

		public bool IgnoreTempLimit
		{
			get { return ConfigActive.IgnoreTempLimit; }
			set { ConfigActive.IgnoreTempLimit = value; }
		}
		public bool ComputePower
		{
			get { return ConfigActive.ComputePower; }
			set { ConfigActive.ComputePower = value; }
		}
		public bool Interlock
		{
			get { return m_Interlock; }
			// Written only by StartIO, from the flag the host passes in.
			private set { m_Interlock = value; }
		}
		public LaserFeedbackModeEnum FeedbackMode
		{
			get { return ConfigActive.Feedback; }
			set
			{
				ConfigActive.Feedback = value;
				// Lets the host learn through HasDisplayChanged that units and limits have
				// changed.
				m_HasDisplayChanged = true;
			}
		}
		public PLD12K5CHPDRange PDRange
		{
			get { return ConfigActive.PDRange; }
			set { ConfigActive.PDRange = value; }
		}

		public double PDTransferFunction
		{
			get { return ConfigActive.PDTransferFunction; }
			set
			{
				if (value <= 0.0)
				{
					// Rejecting zero keeps PowerToCurrent from dividing by zero.
					throw new Exception("PD transfer function value must be greater than 0.");
				}
				ConfigActive.PDTransferFunction = value;
			}
		}

		public double Trimpot
		{
            get { return ConfigActive.Trimpot; }
            set
            {
                if (value < 0.0)
                {
                    throw new Exception("Trimpot value must be greater than or equal to 0 amps.");
                }

                // The upper bound comes from MaxSetpoint, so 100 is accepted in power mode (limit
                // 500 or 5000) but rejected in current mode (limit 12.5).
                if (value > this.MaxSetpoint)
                {
                    throw new Exception("The trimpot value is too high.");
                }

                ConfigActive.Trimpot = value;
            }
        }

		public double Setpoint
		{
			get { return ConfigActive.Setpoint; }
			set
			{
				double sp = 0.0; // Setpoint value in amps above Trimpot value.
				double maxSetpoint = this.MaxSetpoint;

				// Clamps into [Trimpot, MaxSetpoint]. Min is applied last, so the maximum wins if
				// Trimpot exceeds it. With Trimpot 1 and a 12.5 limit, a request of 20 becomes
				// 12.5.
				value = Math.Min( Math.Max(this.Trimpot, value), maxSetpoint);

				// Only the part above the trimpot is driven out; in the example that is 11.5.
				sp = value - this.Trimpot;

				
				if (m_Setpoint.IoNode != null)
				{
					// Scales the offset against the limit and clamps it to 0..SETV_MAX; the
					// example gives 5.07388 * 11.5 / 12.5 = 4.668.
					m_Setpoint.IoNode.PhysicalValue = Math.Max(0.0, Math.Min(SETV_MAX, 5.073879999999999 * sp / maxSetpoint));
					m_Setpoint.IoNode.LogicalValue = value;
					// The live config is updated only when the node exists, so without an
					// allocated node the request is dropped and the getter keeps its old value.
					ConfigActive.Setpoint = value;
				}
			}
		}

		public double IMon
		{
			get
			{
				if (m_IMon.IoNode != null)
					return Convert.ToDouble(m_IMon.IoNode.LogicalValue);
				return 0.0;
			}
		}

		public double PMon
		{
			get
			{
				if (m_PMon.IoNode != null)
					return Convert.ToDouble(m_PMon.IoNode.LogicalValue);
				return 0.0;
			}
		}

		public double LMon
		{
			get
			{
				if (m_LMon.IoNode != null)
					return Convert.ToDouble(m_LMon.IoNode.LogicalValue);
				return 0.0;
			}
		}

		public bool LimitStatus
		{
			get
			{
				if (m_LimitStatus.IoNode == null)
					return false;

				// The flag is reported inverted, so a false physical input reads as true; each
				// read also copies the result into the logical value.
				bool val = !Convert.ToBoolean(m_LimitStatus.IoNode.PhysicalValue);
				m_LimitStatus.IoNode.LogicalValue = val;
				return val;
			}
		}

		public bool Enable
		{
			get { return ConfigActive.Enable; }
			set
			{
				// Writes both sides of the digital output and the live config, so the enable state
				// is saved with the config document.
				m_Enable.IoNode.LogicalValue = value;
				m_Enable.IoNode.PhysicalValue = value;
				ConfigActive.Enable = value;

			}
		}

		#endregion

		#region boilerplate stuff

		/// <summary>
		/// Fills only the descriptive fields and leaves IoNode unset, which is why the accessors
		/// test IoNode for null.
		/// </summary>
		protected LResource CreateLogical(IoFunctionEnum fn, IoTypeEnum ioType, object min, object max, string lbl, string desc)
		{
			LResource ior = new LResource();
			ior.IoFunction = fn;
			ior.IoType = ioType;
			ior.MinPhysical = min;
			ior.MaxPhysical = max;
			ior.Label = lbl;
			ior.Description = desc;
			return ior;
		}

		private void CreateIoFunctions()
		{
			m_Setpoint = CreateLogical(IoFunctionEnum.LaserSetpoint, IoTypeEnum.IoAnalogOut, 0.0, 5.0, "Laser Setpt", "Set point value in units of PD or LD feedback depending on feedback mode");
			
			m_IMon = CreateLogical(IoFunctionEnum.LaserCurrentMonitor, IoTypeEnum.IoAnalogInSingleEnded, 0.0, 5.0, "Laser IMon", "Laser diode actual current in units of amps");

			m_PMon = CreateLogical(IoFunctionEnum.LaserPowerMonitor, IoTypeEnum.IoAnalogInSingleEnded, 0.0, 5.0, "Laser PMon", "Photodiode power feedback monitor");

			m_LMon = CreateLogical(IoFunctionEnum.LaserLimitMonitor, IoTypeEnum.IoAnalogInSingleEnded, 0.0, 5.0, "Laser Limit", "Laser diode current limit monitor");
			
			m_LimitStatus = CreateLogical(IoFunctionEnum.LaserLimitFlag, IoTypeEnum.IoDigitalIn, true, false, "Laser LStat", "Laser driver current limit status flag");
			
			m_Enable = CreateLogical(IoFunctionEnum.LaserEnable, IoTypeEnum.IoDigitalOut, false, true, "Laser Enable", "Asserts the state of the laser driver's remote enable input");
		}

		/// <summary>
		/// Constructor
		/// </summary>
        public PLD12K5CH()
        {
			// The I/O resources are built before anything can ask for them through
			// GetIoRequirements.
			CreateIoFunctions();
			ConfigActive = new PLD12K5CHConfig();
			ConfigTemp = new PLD12K5CHConfig();
			HasTempBeenValidated = false;
		}

		public override string Description
		{
			get
			{
				return "10A, chassis-mount, PLD series laser driver";
			}
		}

		public override DeviceViewType DeviceType
		{
			get { return DeviceViewType.LaserDriver; }
		}

		public override string DisplayName
		{
			get { return "PLD12.5K-CH"; }
		}

		public override int SystemOrdinal
		{
			get { return 99; }
		}

		public override string DeviceClass
		{
			get
			{
				return DEVICE_CLASS;
			}
		}

		/// <summary>
		/// Validation proceeds as follows:
		/// 1. Set Validated flag to FALSE
		/// 2. Parse Config data into ConfigTemp
		/// 3. If successfull, copy ConfigTemp to ConfigActive and set Validated flag to TRUE
		/// 4. Return Validated flag
		/// </summary>
		/// <param name="Data"></param>
		/// <returns></returns>
		public override bool ValidateConfig(XmlNode Data)
		{
			// Parses into the scratch config only, leaving the live config untouched. A failed
			// parse can still leave partial values in the scratch copy, but the flag is false, so
			// those values cannot be applied.
			HasTempBeenValidated = ParseXMLToConfig(Data, this.ConfigTemp);
			return this.HasTempBeenValidated;
		}

		public override void ResetConfigToDefault()
		{
			// Hands a fresh default config to the view rather than writing ConfigActive directly.
			this.View.ApplyConfig(new PLD12K5CHConfig());
		}

		public override bool ApplyValidatedConfig()
		{
			if (this.HasTempBeenValidated == false)
				return false;

			// Apply validated config to device ConfigActive and CtlConfig
			this.View.ApplyConfig(ConfigTemp);

			HasTempBeenValidated = false;
			
			return true;
		}

		public override bool GetConfigDocument(out XmlElement Config)
		{
			// Always returns true; the element is the root of a new document built by
			// CreateXMLFromConfig.
			return CreateXMLFromConfig(out Config, this.ConfigActive);
		}

		/// Stuff for the XML data
		private bool CreateXMLFromConfig(out XmlElement Elt, PLD12K5CHConfig Cfg)
		{
			Dictionary<PLD12K5CHPDRange, string> rangemap = new Dictionary<PLD12K5CHPDRange, string>();
			// Each map holds exactly two entries, so any other enum value in Cfg throws
			// KeyNotFoundException at the lookups below.
			rangemap.Add(PLD12K5CHPDRange.PDRange500uA, "low");
			rangemap.Add(PLD12K5CHPDRange.PDRange5mA, "high");

			Dictionary<LaserFeedbackModeEnum, string> fbmap = new Dictionary<LaserFeedbackModeEnum, string>();
			fbmap.Add(LaserFeedbackModeEnum.LaserModeCurrent, "current");
			fbmap.Add(LaserFeedbackModeEnum.LaserModePower, "power");

			// The fixed en-US culture and the "e" format keep a '.' decimal point on any machine
			// culture, so 1.5 is written as 1.500000e+000, and ParseXMLToConfig reads it back with
			// the same culture.
			CultureInfo enUS = new CultureInfo("en-US");

			XmlDocument doc = CreateXmlDocument(DEVICE_CLASS);
			Elt = doc.DocumentElement;

			//Populate the config element with children
			doc.DocumentElement.AppendChild(AddXmlNode(doc, "fbmode", fbmap[Cfg.Feedback]));
			doc.DocumentElement.AppendChild(AddXmlNode(doc, "pdrange", rangemap[Cfg.PDRange]));
			doc.DocumentElement.AppendChild(AddXmlNode(doc, "trimpot", Cfg.Trimpot.ToString("e", enUS)));
			doc.DocumentElement.AppendChild(AddXmlNode(doc, "pdxfer", Cfg.PDTransferFunction.ToString("e", enUS)));
			doc.DocumentElement.AppendChild(AddXmlNode(doc, "setpt", Cfg.Setpoint.ToString("e", enUS)));
			// Booleans are lowercased to true/false, a form Boolean.TryParse accepts on the read
			// side.
			doc.DocumentElement.AppendChild(AddXmlNode(doc, "enable", Cfg.Enable.ToString().ToLower()));
			doc.DocumentElement.AppendChild(AddXmlNode(doc, "computepower", Cfg.ComputePower.ToString().ToLower()));
			doc.DocumentElement.AppendChild(AddXmlNode(doc, "ignoretlim", Cfg.IgnoreTempLimit.ToString().ToLower()));

			return true;
		}

		private bool ParseXMLToConfig(XmlNode Elt, PLD12K5CHConfig Cfg)
		{
			Dictionary<string, PLD12K5CHPDRange> rangemap = new Dictionary<string, PLD12K5CHPDRange>();
			rangemap.Add("high", PLD12K5CHPDRange.PDRange5mA);
			rangemap.Add("low", PLD12K5CHPDRange.PDRange500uA);

			Dictionary<string, LaserFeedbackModeEnum> fbmap = new Dictionary<string, LaserFeedbackModeEnum>();
			fbmap.Add("current", LaserFeedbackModeEnum.LaserModeCurrent);
			fbmap.Add("power", LaserFeedbackModeEnum.LaserModePower);

			CultureInfo enUS = new CultureInfo("en-US");

			/// Validate the incoming XMLNode as being a valid element based of PLD12K5CH config schema.
			/// Make a copy of the incoming Elt.
			XmlDocument Tmp = CreateXmlDocument();
			// Importing a deep copy into a new document lets the schema be attached and validated
			// without touching the caller's document.
			Tmp.AppendChild(Tmp.ImportNode(Elt, true));
			// Rejected input leaves Cfg unchanged, because validation runs before any field is
			// written.
			if (IsDocumentValid(Tmp) == false) return false;

			string tmp;
			foreach(XmlNode cfg in Tmp.DocumentElement.ChildNodes) {
				tmp = cfg.FirstChild.Value;
				// The value is the element's first child, its text. Unrecognised element names
				// fall through the switch, and a missing element leaves its field at its previous
				// value.
				switch(cfg.Name)
				{
				case "fbmode" :
				    // A text not in the map throws KeyNotFoundException, which propagates out of
				    // ValidateConfig.
				    Cfg.Feedback = fbmap[tmp];
				    break;
				case "pdrange" :
				    Cfg.PDRange = rangemap[tmp];
				    break;
				case "trimpot" :
				    // TryParse writes 0 into the field when the text does not parse, and the
				    // result is not checked, so a bad number becomes 0 before the range checks
				    // run.
				    Double.TryParse(tmp, NumberStyles.Any, enUS, out Cfg.Trimpot);
				    break;
				case "pdxfer" :
				    Double.TryParse(tmp, NumberStyles.Any, enUS, out Cfg.PDTransferFunction);
				    break;
				case "setpt" :
				    Double.TryParse(tmp, NumberStyles.Any, enUS, out Cfg.Setpoint);
				    break;
				case "enable" :
				    // Likewise, a boolean that does not parse becomes false.
				    Boolean.TryParse(tmp, out Cfg.Enable);
				    break;
				case "computepower" :
				    Boolean.TryParse(tmp, out Cfg.ComputePower);
				    break;
				case "ignoretlim" :
				    Boolean.TryParse(tmp, out Cfg.IgnoreTempLimit);
				    break;
				}
			}

			// These checks run after the loop because MaxSetpoint depends on Feedback and PDRange,
			// which any element of the loop may have set.
			if (Cfg.IsTrimpotValid() == false) {
				return false;
			}

			if (Cfg.IsSetpointValid() == false) {
				return false;
			}

			if (Cfg.IsPDTransferFunctionValid() == false)
			{
				return false;
			}

			return true;
		}

		private bool IsDocumentValid(XmlDocument Doc)
		{
			try
			{
				// The root must be in this device's namespace before the schema is even loaded.
				if (Doc.DocumentElement.NamespaceURI != DEVICE_CLASS)
					return false;

				ResourceManager rm = new ResourceManager("Fenlerio.UsbKit.Properties.Resources", typeof(PLD12K5CH).Assembly);
				// The schema text is read from the assembly resources on every call.
				Doc.Schemas.Add(XmlSchema.Read(new StringReader(rm.GetString("PLD12K5CH_SCHEMA_IMPL")), null));
				// With no handler, validation errors throw, and the catch turns that or any other
				// failure, such as a missing resource string, into false.
				Doc.Validate(null);
				return true;
			}
			catch
			{
				return false;
			}
		}

		public override bool GetIoRequirements(ref List<LResource> Reqs)
		{
			// Clears the list first, so it holds exactly these six resources in this order.
			Reqs.Clear();
			Reqs.Add(m_Setpoint);
			Reqs.Add(m_IMon);
			Reqs.Add(m_PMon);
			Reqs.Add(m_LMon);
			Reqs.Add(m_LimitStatus);
			Reqs.Add(m_Enable);

			return true;
		}

		public override bool GetProductImage(out Image Img, ImageTypeEnum ImageType)
		{
			Img = null;

			Assembly assy = Assembly.GetExecutingAssembly();
            // Load image resources
			if (ImageType == ImageTypeEnum.ImageFull)
			{
                // ImageFull selects the large picture; every other image type gets the small one.
                Img = Image.FromStream(assy.GetManifestResourceStream(IMAGE_LARGE));
			}
			else
			{
                Img = Image.FromStream(assy.GetManifestResourceStream(IMAGE_SMALL));
			}
			return true;
		}

		/// <summary>
		/// Reads and converts the monitor inputs, then updates the view.
		/// </summary>
		/// <param name="Interlock">Default state of the Interlock flag</param>
		public override void StartIO(ref bool Interlock)
		{
			// Only stores the host's flag; the monitors are then refreshed in the order IMon,
			// LMon, PMon before the view reads them, so GetControl must have run first.
			this.Interlock = Interlock;

			// Get Telemetry, Conversion, Filter
			TransformIMon();
			TransformLMon();
			TransformPMon();

			// View update
			View.UpdateMonitors();
		}

		/// <summary>
		/// Conversion of the measured IMon voltage into laser diode current.
		/// </summary>
		private void TransformIMon()
		{
			bool mapNodeIsNull = (m_IMon.IoNode == null);
			double iMonRaw = mapNodeIsNull ? 0.0d : Convert.ToDouble(m_IMon.IoNode.PhysicalValue);
			// Divides the measured voltage by 0.198, so 0.594 gives 3.0.
			double iMonVal = iMonRaw/0.198;

			// Blends with the previous logical value: from 2.0, the stored value becomes (2.0 * 3
			// + 3.0) / 4 = 2.25.
			m_IMon.IoNode.LogicalValue = IoFilter(IMon, iMonVal);
        }

		/// <summary>
		/// Generic filter.
		/// </summary>
		private double IoFilter(double Current, double NewVal, int Scale)
		{
			// Running weighted average in which the new sample has weight 1/Scale: with Scale 4,
			// previous 8 and new 0, the result is 6. Scale 1 returns NewVal unchanged.
			return (Current * (Scale - 1.0) + NewVal) / Scale;
		}

		/// <summary>
		/// Overloaded Generic filter without filter scale argument.
		/// <para>Uses a DEFAULT_FILTER_SCALE</para>
		/// </summary>
		private double IoFilter(double Current, double NewVal)
		{
			return IoFilter(Current, NewVal, DEFAULT_FILTER_SCALE);
		}

		/// <summary>
		/// Conversion of the raw voltage read from the photodiode input.
		/// </summary>
		private void TransformPMon()
		{
			double pMonVolts = m_PMon.IoNode == null ? 0.0d : Convert.ToDouble(m_PMon.IoNode.PhysicalValue);
			double curVal = PMon;
			// Uses the live PD range, so changing PDRange rescales the next sample while the
			// filter still blends in values from the old range.
			double newVal = RawToPower(pMonVolts, PDRange);
			m_PMon.IoNode.LogicalValue = IoFilter(curVal, newVal, DEFAULT_FILTER_SCALE);
        }

		private void TransformLMon()
		{
			double mapNodeOutputMonNodeOut = Convert.ToDouble(m_LMon.IoNode.PhysicalValue);
			double curVal = LMon;

			double RL = 24.9e3;
			double R15 = 1.0e3;
			double VCC = 5.0;

			// x = 1000 / 25900, about 0.0386.
			double x = R15 / (R15 + RL);
			// Removes the VCC * x share and rescales: 1.0 gives (1.0 - 0.193) / 0.961 = 0.839, and
			// the division by 0.198 below gives about 4.24.
			double val = (mapNodeOutputMonNodeOut - (VCC * x)) / (1.0 - x);

			val /= 0.198;

			// A reading below VCC * x yields a negative value, which is clamped to 0 after
			// filtering.
			m_LMon.IoNode.LogicalValue = Math.Max(0.0, IoFilter(curVal, val));
        }

		/// <summary>
		/// Set units and initial values for Node resources.
		/// </summary>
		public override void PostAllocInit()
		{
			// Every resource's IoNode must exist here, because SetUnits writes through it without
			// a null check.
			SetUnits(m_Setpoint, "V", "A", 0.0, 0.0);
			SetUnits(m_IMon, "V", "A", 0.0, 0.0);
			SetUnits(m_PMon, "V", "\u00B5A", 0.0, 0.0);
			SetUnits(m_LMon, "V", "A", 0.0, 0.0);
			SetUnits(m_LimitStatus, "", "", 0.0, 0.0);
			SetUnits(m_Enable, "", "", 0.0, 0.0);
		}

		private void SetUnits(LResource ior, string pUnits, string lUnits, object pVal, object lVal)
		{
			ior.IoNode.PhysicalUnits = pUnits;
			ior.IoNode.LogicalUnits = lUnits;
			ior.IoNode.PhysicalValue = pVal;
			ior.IoNode.LogicalValue = lVal;
		}

		public override Control GetControl()
		{
            // Each call builds a new control, links it back to this module and replaces the View
            // the other methods use.
            View = new PLD12K5CHCtl();
            View.ParentModule = this;
            return View;
		}

		public override void PreCloseControl()
		{
			base.PreCloseControl();

			// Runs after the base cleanup and drives the enable output low through the Enable
			// setter, which also records false in the live config.
			this.Enable = false;
		}

		public override bool HasDisplayChanged
		{
			get
			{
				// Read-and-clear: the first read after a FeedbackMode change returns true, and
				// later reads return false until the next change.
				bool isChanged = m_HasDisplayChanged;
				m_HasDisplayChanged = false;
				return isChanged;
			}
		}

		public override bool LockDataDimensions
		{
			get { return this.m_LockDataDimensions; }
			set { this.m_LockDataDimensions = value; }
		}
        #endregion
    }
}
