using System;
using System.Collections.Generic;
using System.Xml.Schema;
using System.IO;
using System.Reflection;
using System.Xml;
using System.Threading;
using System.Windows.Forms;
using System.Drawing;
using System.Globalization;
using System.Resources;

namespace Fenlerio.UsbKit
{
	/// <summary>
	/// This device view represents a complete implementation of the PTC-series
	/// temperature controller hosted inside the USB resource kit system.
	/// </summary>
	public class PTC10K : DeviceView
	{
		/// <summary>
		/// Weight of the running average in IoFilter: each new sample counts 1/4 and the previous
		/// value 3/4.
		/// </summary>
		private const double FILTER_SCALE = 4.0;
		private const string RESOURCE_IMAGE_SMALL = "Fenlerio.UsbKit.Images.PTC-CH-USB4.png";
		private const string RESOURCE_IMAGE_LARGE = "Fenlerio.UsbKit.Images.PTC-CH-USB-large3.png";

		private bool bHasDisplayChanged;
		private bool bLockDataDimensions;
		private bool bConfigIsValidated;
		/// <summary>
		/// Fixed to en-US so numbers are written and parsed with a '.' decimal point whatever the
		/// machine's locale.
		/// </summary>
		private CultureInfo Language;
		private PTC10KCtl View;
		private PTC10KCfg ActiveConfig;
		private PTC10KCfg TempConfig;
		private TempSensor ActiveSensor;
		private LResource m_ActT;
		private double m_fActualRaw = 0.0;
		private double m_fSetTMonV;
		private LResource m_SetTMon;
		private LResource m_SetT;
		private LResource m_Enabled;

		public PTC10K()
		{
			this.bConfigIsValidated = false;
			this.bHasDisplayChanged = false;
			this.bLockDataDimensions = false;
			this.ActiveSensor = null;
			this.ActiveConfig = new PTC10KCfg();
			this.Language = new CultureInfo("en-US");
			// Runs in the constructor so GetIoRequirements can hand out the four resources before
			// PostAllocInit.
			CreateIoFunctions();
		}

		protected virtual string DEVICE_SCHEMA_RESOURCE { get { return "PTCSERIES_SCHEMA"; } }

		public override string Description
		{
			get { return "PTC Series Temperature Controller Module"; }
		}

		public override string DeviceClass
		{
			get { return "http://www.soldanor.com/schema/prod/ptcseries-1.0"; }
		}

		public override DeviceViewType DeviceType
		{
			get { return DeviceViewType.TempController; }
		}

		public override string DisplayName
		{
			get { return "PTC Series"; }
		}

		public override bool HasDisplayChanged
		{
			// Reading this clears the flag, so each change is reported to only one caller.
			get 
			{
				bool Changed = this.bHasDisplayChanged;
				this.bHasDisplayChanged = false;
				return Changed;
			}
		}

		public override bool LockDataDimensions
		{
			get { return this.bLockDataDimensions; }
			set { this.bLockDataDimensions = value; }
		}

		public override int SystemOrdinal
		{
			get { return 99; }
		}

		public override void ResetConfigToDefault()
		{
			this.TempConfig = new PTC10KCfg();
			this.View.ApplyConfig(this.TempConfig);
		}

		/// <summary>
		/// First half of a two-step load: the parsed result waits in TempConfig until
		/// ApplyValidatedConfig is called.
		/// </summary>
		public override bool ValidateConfig(XmlNode Data)
		{
			this.TempConfig = new PTC10KCfg();
			this.bConfigIsValidated = ParseXmlToConfig(Data, this.TempConfig);
			return this.bConfigIsValidated;
		}

		private bool ParseXmlToConfig(XmlNode Data, PTC10KCfg Cfg)
		{
			string Text;
			Dictionary<string, PTCSourceEnum> Source = new Dictionary<string,PTCSourceEnum>();
			Source.Add("internal", PTCSourceEnum.Internal);
			Source.Add("external", PTCSourceEnum.External);

			// alias the resulting document
			XmlDocument Doc = CreateXmlDocument();
			// Imports a deep copy of Data, so validation works on the new document and leaves the
			// caller's node untouched.
			Doc.AppendChild(Doc.ImportNode(Data, true));
			if (!IsDocumentValid(Doc)) return false;
			
			// traverse the Data node and extract configuration directives
			foreach (XmlNode Leaf in Doc.DocumentElement.ChildNodes)
			{
				// nulls are regarded as empty
				if (Leaf.FirstChild == null)
				{
					// An element with no child node is read as empty text, which fails the numeric
					// TryParse calls below.
					Text = "";
				}
				else
				{
					Text = Leaf.FirstChild.Value;
				}

				// convert values based on Text node name
				switch (Leaf.Name)
				{
					// sensor
					case "sensor":
						Cfg.Sensor = Text;
						break;

					// setpoint
					case "setpoint":
						// Uses the same culture as GetConfigDocument, so saved values read back
						// unchanged.
						if (!double.TryParse(Text, NumberStyles.Any, Language, out Cfg.Setpoint)) return false;
						break; 

					// trimpot
					case "trimpot":
						if (!double.TryParse(Text, NumberStyles.Any, Language, out Cfg.Trimpot)) return false;
						break;

					// templimhi
					case "tlimhigh":
						if (!double.TryParse(Text, NumberStyles.Any, Language, out Cfg.TempLimitHigh)) return false;
						break;

					// templimlo
					case "tlimlow":
						if (!double.TryParse(Text, NumberStyles.Any, Language, out Cfg.TempLimitLow)) return false;
						break;

					// enabled
					case "enabled":
						// XmlConvert.ToBoolean throws FormatException on text other than the XML
						// boolean forms rather than returning false.
						Cfg.Enabled = XmlConvert.ToBoolean(Text);
						break;

					// use calibration
					case "usecal":
						Cfg.UseCalibration = XmlConvert.ToBoolean(Text);
						break;

					// control source
					case "setsource":
						// Text that is not a key of Source throws KeyNotFoundException here rather
						// than returning false.
						Cfg.SetSource = Source[Text];
						break;
					case "enablesource":
						Cfg.EnableSource = Source[Text];
						break;

				}
			}

			return true;
		}

		private bool IsDocumentValid(XmlDocument Doc)
		{
			try
			{
				// The root must be in the DeviceClass namespace before any schema is loaded.
				if (Doc.DocumentElement.NamespaceURI != this.DeviceClass) return false;
				System.Resources.ResourceManager Manager = new System.Resources.ResourceManager("Fenlerio.UsbKit.Properties.Resources", typeof(PTC10K).Assembly);
				// DEVICE_SCHEMA_RESOURCE is virtual, so a derived view can validate against a
				// different resource.
				Doc.Schemas.Add(XmlSchema.Read(new StringReader(Manager.GetString(this.DEVICE_SCHEMA_RESOURCE)), null));
				// With a null handler, Validate throws on the first schema error; the catch turns
				// that into false.
				Doc.Validate(null);
				return true;
			}
			catch
			{
				return false;
			}
		}

		public override bool ApplyValidatedConfig()
		{
			// the config must first be validated first and accepted
			if (!this.bConfigIsValidated) return false;

			// apply the config to the GUI
			this.View.ApplyConfig(this.TempConfig);
			// Cleared so one validated config can be applied only once; a second apply needs a new
			// ValidateConfig call.
			this.bConfigIsValidated = false;
			return true;
		}

		public override bool GetConfigDocument(out XmlElement Config)
		{
			Dictionary<PTCSourceEnum, string> Source = new Dictionary<PTCSourceEnum,string>();
			Source.Add(PTCSourceEnum.External, "external");
			Source.Add(PTCSourceEnum.Internal, "internal");

			Dictionary<bool, string> Flag = new Dictionary<bool,string>();
			Flag.Add(true, "true");
			Flag.Add(false, "false");

			// alias the resulting document
			XmlDocument Doc = CreateXmlDocument(this.DeviceClass);
			// Writes ActiveConfig, not TempConfig; a config that is validated but not applied is
			// not saved.
			Config = Doc.DocumentElement;

			// fill the document up with the current configuration
			Config.AppendChild(AddXmlNode(Doc, "sensor", this.ActiveConfig.Sensor));
			Config.AppendChild(AddXmlNode(Doc, "setpoint", this.ActiveConfig.Setpoint.ToString(Language)));
			Config.AppendChild(AddXmlNode(Doc, "trimpot", this.ActiveConfig.Trimpot.ToString(Language)));
			Config.AppendChild(AddXmlNode(Doc, "tlimhigh", this.ActiveConfig.TempLimitHigh.ToString(Language)));
			Config.AppendChild(AddXmlNode(Doc, "tlimlow", this.ActiveConfig.TempLimitLow.ToString(Language)));
			Config.AppendChild(AddXmlNode(Doc, "enabled", Flag[this.ActiveConfig.Enabled]));
			Config.AppendChild(AddXmlNode(Doc, "usecal", Flag[this.ActiveConfig.UseCalibration]));
			Config.AppendChild(AddXmlNode(Doc, "setsource", Source[this.ActiveConfig.SetSource]));
			Config.AppendChild(AddXmlNode(Doc, "enablesource", Source[this.ActiveConfig.EnableSource]));

			return true;
		}

		#region ***** I/O Routines *****

		public override bool GetIoRequirements(ref List<LResource> Reqs)
		{	
			// clear out and refill requirements
			Reqs.Clear();
			// Order of requirements is SetT, ActT, SetTMon, Enabled.
			Reqs.Add(this.m_SetT);
			Reqs.Add(this.m_ActT);
			Reqs.Add(this.m_SetTMon);
			Reqs.Add(this.m_Enabled);
			return true;
		}

		public override void PostAllocInit()
		{
			// time to finish initializing the I/O requirements
			SetUnits(this.m_SetT, "V", "°C", 1.0, 25.0);
			SetUnits(this.m_ActT, "V", "°C", 1.0, 25.0);
			SetUnits(this.m_SetTMon, "V", "°C", 1.0, 25.0);
			SetUnits(this.m_Enabled, "", "", false, false);
		}

		public override void StartIO(ref bool Interlock)
		{
			// filter the incoming physical values very slightly using previous values
			this.m_fActualRaw = IoFilter(this.m_fActualRaw, Convert.ToDouble(this.m_ActT.IoNode.PhysicalValue));
			// Both filtered values start at 0.0, so a steady input ramps up: a constant 4.0 V
			// gives 1.0, 1.75, 2.3125 and so on.
			this.m_fSetTMonV = IoFilter(this.m_fSetTMonV, Convert.ToDouble(this.m_SetTMon.IoNode.PhysicalValue));

			// store the values in the I/O resource
			this.m_SetTMon.IoNode.PhysicalValue = this.m_fSetTMonV;
			try
			{
				// Throws when calibration is on and no sensor is selected; the empty catch then
				// keeps the previous logical value.
				this.m_SetTMon.IoNode.LogicalValue = ToTemp(this.m_fSetTMonV);
			}
			catch
			{
			}

			// perform gui-related IO functions
			this.View.HandleIO();

			// report the result of the temperature limit check
			Interlock = IsBeyondTempLimit;
		}

		private double IoFilter(double Current, double NewVal)
		{
			// x[t] = (x[t-1]*W + X[t]) / (W + 1)
			return ((Current * (PTC10K.FILTER_SCALE - 1.0) + NewVal) / PTC10K.FILTER_SCALE);
		}

		private LResource CreateLogical(IoFunctionEnum fn, IoTypeEnum ioType, object min,
			object max, string lbl, string desc)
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

		private void SetUnits(LResource ior, string pUnits, string lUnits, object pVal, object lVal)
		{
			ior.IoNode.PhysicalUnits = pUnits;
			ior.IoNode.LogicalUnits = lUnits;
			ior.IoNode.PhysicalValue = pVal;
			ior.IoNode.LogicalValue = lVal;
		}

		private void CreateIoFunctions()
		{
			// create the base settings for I/O requirements
			m_SetT = this.CreateLogical(IoFunctionEnum.TempSetpoint, IoTypeEnum.IoAnalogOut, 0.0, 5.0, "Temp Set", "Sets the temperature set point via the remote set point input");
			m_ActT = this.CreateLogical(IoFunctionEnum.TempActualMonitor, IoTypeEnum.IoAnalogInSingleEnded, 0.0, 5.0, "Temp Act", "Indicates the measured temperature of the load");
			m_SetTMon = this.CreateLogical(IoFunctionEnum.TempSetMonitor, IoTypeEnum.IoAnalogInSingleEnded, 0.0, 5.0, "Set Monitor", "Indicates the set point monitor value from the unit");
			m_Enabled = this.CreateLogical(IoFunctionEnum.TempEnable, IoTypeEnum.IoDigitalOut, false, true, "Temp Enable", "Enables or disables the temperature controller via the remote enable");
		}

		#endregion

		#region ***** GUI Methods *****

		public override Control GetControl()
		{
			// create the initial instance of the controller
			PTC10KCfg Cfg = new PTC10KCfg();
			// Each call replaces View; ResetConfigToDefault and ApplyValidatedConfig use View and
			// need this to have run first.
			this.View = new PTC10KCtl(this);
			// The new control shows defaults, not ActiveConfig.
			this.View.ApplyConfig(Cfg);
			return this.View;
		}

		/// <summary>
		/// Retrieves a reference to the device product image.
		/// </summary>
		/// <param name="Img">When the function returns, Img will contain a reference to
		/// the Image object that corresponds to the product of this device.
		/// </param>
		public override bool GetProductImage(out Image Img, ImageTypeEnum ImageType)
		{
			Img = null;
			Assembly Asm = Assembly.GetExecutingAssembly();
			if (ImageType == ImageTypeEnum.ImageFull)
			{
				// The stream stays open because Image.FromStream needs it for the life of the
				// image.
				Img = Image.FromStream(Asm.GetManifestResourceStream(RESOURCE_IMAGE_LARGE));
			}
			else
			{
				Img = Image.FromStream(Asm.GetManifestResourceStream(RESOURCE_IMAGE_SMALL));
			}
			
			return true;
		}

		#endregion

		#region ***** Public Methods & Properties **

		/// <summary>
		/// Converts a raw input value from the source unit to an equivalent temperature reading in °C
		/// using the active temperature sensor. Source units generally range from 0 to 4.096 V.
		/// </summary>
		/// <param name="Voltage">The raw input voltage to convert.</param>
		/// <returns></returns>
		public double ToTemp(double Voltage)
		{
			return ToTemp(Voltage, this.ActiveSensor);
		}

		/// <summary>
		/// Converts a raw input value from the source unit to an equivalent temperature reading in °C
		/// using the supplied temperature sensor. Source units generally range from 0 to 4.096 V.
		/// </summary>
		/// <param name="Voltage">The raw input voltage to convert.</param>
		/// <param name="ts">Temperature sensor used to interpolate the result.</param>
		/// <returns></returns>
		public double ToTemp(double Voltage, TempSensor ts)
		{
			// check calibration flag
			if (this.UseCalibration)
			{
				// The null check runs only with calibration on; without it, Voltage is returned
				// unchanged, so "°C" values are volts.
				if (ts == null) throw new Exception("No sensor was selected.");
				return ts.SourceUnitsToTemp(Voltage);
			}
			else
			{
				return Voltage;
			}
		}

		/// <summary>
		/// Converts a temperature reading in °C to the equivalent source unit representation using the active
		/// temperature sensor to interpolate the results. Source units generally range from 0 to 4.096 V.
		/// </summary>
		/// <param name="Temp">The temperature value to convert.</param>
		/// <returns></returns>
		public double FromTemp(double Temp)
		{
			return FromTemp(Temp, this.ActiveSensor);
		}

		/// <summary>
		/// Converts a temperature reading in °C to the equivalent source unit representation using a temperature
		/// sensor to interpolate the results. Source units generally range from 0 to 4.096 V.
		/// </summary>
		/// <param name="Temp">The temperature value to convert.</param>
		/// <param name="ts">Temperature sensor used in the conversion.</param>
		/// <returns></returns>
		public double FromTemp(double Temp, TempSensor ts)
		{
			// check calibration flag
			if (this.UseCalibration)
			{
				if (ts == null) throw new Exception("No sensor was selected.");
				return ts.TempToSourceUnits(Temp);
			}
			else
			{
				return Temp;
			}
		}

		/// <summary>
		/// Retrieves the list of configured sensors.
		/// </summary>
		/// <param name="Sensors">The list that receives the configured sensors.</param>
		/// <returns></returns>
		public bool GetSensorList(List<TempSensor> Sensors)
		{
			// The caller's list is emptied before it is filled.
			Sensors.Clear();
			return KitData.GetSensorList(ref Sensors);
		}

		/// <summary>
		/// Retrieves a reference to the currently-selected sensor.
		/// </summary>
		/// <returns></returns>
		public TempSensor GetActiveSensor()
		{
			return this.ActiveSensor;
		}

		/// <summary>
		/// Gets or sets the current sensor profile used for temperature reference.
		/// </summary>
		public string TempSensor
		{
			get { return this.ActiveConfig.Sensor; }
			set
			{
				bool bFound = false;

				// ensure the sensor is placed in the config
				List<TempSensor> Sensors = new List<TempSensor>();
				this.GetSensorList(Sensors);
				
				// find the sensor that is being referenced
				foreach (TempSensor ts in Sensors)
				{
					// Exact, case-sensitive match; the first sensor with that name wins.
					if (ts.Name == value)
					{
						this.ActiveSensor = ts;
						bFound = true;
						break;
					}
				}

				// was the active sensor found?
				if (!bFound) throw new Exception("Unable to find a configuration profile for the specified temperature sensor.");
				this.ActiveConfig.Sensor = value;
			}
		}

		/// <summary>
		/// Gets or sets a flag indicating whether or not all calculations are returned in degrees C
		/// or in source units (0-4.096V).
		/// </summary>
		public bool UseCalibration 
		{ 
			get
			{
				return ActiveConfig.UseCalibration;
			}
			set
			{
				ActiveConfig.UseCalibration = value;
			}
		}

		/// <summary>
		/// Gets the current actual temperature value in degrees C as calculated
		/// by the LUT of the active sensor, if calibration is used.
		/// </summary>
		public double Actual
		{
			get 
			{
				double Raw = this.ActualRaw;
				double Act = ToTemp(Raw);
				// Reading Actual also writes the converted value to the ActT logical value.
				this.m_ActT.IoNode.LogicalValue = Act;
				return Act;
			}
		}

		/// <summary>
		/// Gets the raw, unmodified input of the actual temperature measured.
		/// </summary>
		public double ActualRaw
		{
			get { return this.m_fActualRaw; }
		}

		/// <summary>
		/// Gets or sets the unprocessed Set Monitor output, returned by the device.
		/// </summary>
		public double SetTMonV
		{
			get { return this.m_fSetTMonV; }
			protected set { this.m_fSetTMonV = value; }
		}

		/// <summary>
		/// Gets the processed Set Monitor output, in °C, as calculated by the LUT
		/// of the active sensor.
		/// </summary>
		public double SetTMonT
		{
			get
			{
				// Before the first StartIO this is the 25.0 start value set in PostAllocInit.
				return Convert.ToDouble(this.m_SetTMon.IoNode.LogicalValue);
			}
		}

		/// <summary>
		/// Gets or sets the set temperature, in °C
		/// </summary>
		public double Setpoint 
		{
			get
			{
				return ActiveConfig.Setpoint;
			}
			set
			{
				// The logical value is set first; if FromTemp throws, the physical output and the
				// stored setpoint keep their old values.
				this.m_SetT.IoNode.LogicalValue = value;
				this.m_SetT.IoNode.PhysicalValue = this.FromTemp(value);
				ActiveConfig.Setpoint = value;
			}
		}

		/// <summary>
		/// Gets or sets the stored value of the internal trimpot. Note that
		/// this value is not immediately applied to a device.
		/// </summary>
		public double Trimpot 
		{
			get
			{
				return ActiveConfig.Trimpot;
			}
			set 
			{
				ActiveConfig.Trimpot = value;
			}
		}

		/// <summary>
		/// Gets or sets the SetSource value: how the remote set input
		/// is controlled by either the device or the remote source.
		/// </summary>
		public PTCSourceEnum SetSource
		{
			get { return this.ActiveConfig.SetSource; }
			set { this.ActiveConfig.SetSource = value; }
		}

		/// <summary>
		/// Gets or sets the EnableSource value: how the remote enable
		/// input is controlled by either the device or the remote source.
		/// </summary>
		public PTCSourceEnum EnableSource
		{
			get { return this.ActiveConfig.EnableSource; }
			set 
			{
				this.ActiveConfig.EnableSource = value;
				// Reassigns Enabled so the output is rechecked under the new source; switching to
				// Internal forces it off.
				this.Enabled = this.Enabled;
			}
		}

		/// <summary>
		/// Gets or sets whether or not the temperature controller is enabled.
		/// </summary>
		public bool Enabled
		{
			get { return this.ActiveConfig.Enabled; }
			set
			{
				// make sure the user has authority, otherwise force disabled
				if (EnableSource == PTCSourceEnum.External)
				{
					this.m_Enabled.IoNode.LogicalValue = value;
					this.m_Enabled.IoNode.PhysicalValue = value;
					this.ActiveConfig.Enabled = value;
				}
				else
				{
					this.m_Enabled.IoNode.LogicalValue = false;
					this.m_Enabled.IoNode.PhysicalValue = false;
					this.ActiveConfig.Enabled = false;
				}
			}
		}

		/// <summary>
		/// Gets or sets the upper temperature limit.
		/// </summary>
		public double TempLimitHigh
		{
			set { this.ActiveConfig.TempLimitHigh = value; }
			get { return this.ActiveConfig.TempLimitHigh; }
		}

		/// <summary>
		/// Gets or sets the lower temperature limit.
		/// </summary>
		public double TempLimitLow
		{
			get { return this.ActiveConfig.TempLimitLow; }
			set { this.ActiveConfig.TempLimitLow = value; }
		}

		/// <summary>
		/// Gets a value indicating whether or not the current temperature
		/// lies beyond the defined temperature limits.
		/// </summary>
		public bool IsBeyondTempLimit
		{
			get
			{
				double Act;
				try
				{
					Act = this.Actual;
				}
				catch
				{
					// no usable reading, so the temperature cannot be shown to lie within the band
					return true;
				}
				// Min and Max let the limits be given in either order: high 20 and low 30 give a
				// band of 20 to 30.
				double Lo = Math.Min(this.TempLimitHigh, this.TempLimitLow);
				double Hi = Math.Max(this.TempLimitHigh, this.TempLimitLow);
				// True means the temperature lies outside the band. With the default limits of 1.0
				// and 1.0, any other reading returns true; a NaN reading returns false.
				if (Act > Hi) return true;
				if (Act < Lo) return true;
				return false;
			}
		}

		#endregion
	}

	public class PTC10KCfg
	{
		public double Setpoint;
		public double Trimpot;
		public string Sensor;

		public PTCSourceEnum SetSource;
		public PTCSourceEnum EnableSource;

		public bool Enabled;
		public bool UseCalibration;

		public double TempLimitHigh;
		public double TempLimitLow;

		/// <summary>
		/// Copies all nine fields; a field added to the class must be added here too.
		/// </summary>
		public void CopyTo(PTC10KCfg Target)
		{
			Target.Setpoint = this.Setpoint;
			Target.Sensor = this.Sensor;
			Target.Trimpot = this.Trimpot;
			Target.SetSource = this.SetSource;
			Target.EnableSource = this.EnableSource;
			Target.Enabled = this.Enabled;
			Target.UseCalibration = this.UseCalibration;
			Target.TempLimitHigh = this.TempLimitHigh;
			Target.TempLimitLow = this.TempLimitLow;
		}

		public PTC10KCfg()
		{
			this.Sensor = "";
			this.UseCalibration = false;
			// Default setpoint and limits are all 1.0, and both sources are External.
			this.Setpoint = 1.0;
			this.Trimpot = 0.0;
			this.TempLimitHigh = 1.0;
			this.TempLimitLow = 1.0;
			this.Enabled = false;

			this.SetSource = PTCSourceEnum.External;
			this.EnableSource = PTCSourceEnum.External;
		}

		public PTC10KCfg(PTC10KCfg Template)
		{
			// A null Template throws NullReferenceException.
			Template.CopyTo(this);
		}
	}
}
