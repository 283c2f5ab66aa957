/*
 * Runs one temperature controller channel through three analog resources: a set-point output and
 * two monitor inputs, one for the set temperature and one for the actual temperature. Each
 * resource carries a physical voltage and a logical °C value. StartIO smooths each monitor
 * reading, converts it to temperature through the active sensor when calibration is on, reports
 * whether the actual temperature has left the limits, and refreshes the view. Settings live in
 * ConfigActive and are written to XML from there. Incoming XML is parsed into ConfigTemp by
 * ValidateConfig and reaches the view only through a later ApplyValidatedConfig. GetControl must
 * run before StartIO, ApplyValidatedConfig or ResetConfigToDefault, since they use the view it
 * creates.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Schema;

namespace Fenlerio.UsbKit
{
	/// <summary>
	/// Subclasses change the schema resource name and the identity strings; validation and I/O stay
	/// here.
	/// </summary>
	public class LDTCxx20TC : DeviceView
	{
		private const string IMAGE_SMALL = "Fenlerio.UsbKit.LDTC-USB5.png";

		private const string IMAGE_LARGE = "Fenlerio.UsbKit.LDTC-USB5large-B.png";

		private const string DEVICE_CLASS = "http://www.soldanor.com/schema/prod/LDTC-TC-1.0";

		/// <summary>
		/// Weight of the running average; the two-argument IoFilter passes the same value, 4.
		/// </summary>
		private const int DEFAULT_FILTER_SCALE = 4;

		private const double VSET_MIN = 0.0;

		private const double VSET_MAX = 5.0;

		/// <summary>
		/// A fixed en-US culture makes the set point and limits parse and print with a period as
		/// the decimal separator on any machine locale.
		/// </summary>
		private readonly CultureInfo Language = new CultureInfo("en-us");

		private LDTCxx20TCCtl View;

		private LResource m_Setpoint;

		private LResource m_SetTMon;

		private LResource m_ActTMon;

		private LDTC_TCConfig ConfigActive;

		private LDTC_TCConfig ConfigTemp;

		private TempSensor ActiveSensor;

		/// <summary>
		/// Filtered monitor voltages that carry over between StartIO calls, so each call blends
		/// into the last result.
		/// </summary>
		private double m_ActTMonV;

		private double m_SetTMonV;

		private bool m_Interlock;

		private bool m_LockDataDimensions;

		private bool m_HasDisplayChanged;

		/// <summary>
		/// Set by ValidateConfig and cleared by ApplyValidatedConfig, so one validated ConfigTemp
		/// is applied at most once.
		/// </summary>
		private bool HasBeenValidated;

		public override string Description
		{
			get
			{
				return "2 amp chassis-mount temperature controller";
			}
		}

		public override DeviceViewType DeviceType
		{
			get
			{
				return DeviceViewType.TempController;
			}
		}

		public override string DeviceClass
		{
			get
			{
				return "http://www.soldanor.com/schema/prod/LDTC-TC-1.0";
			}
		}

		public override string DisplayName
		{
			get
			{
				return "LDTCxx20";
			}
		}

		public override bool HasDisplayChanged
		{
			get
			{
				// Read-and-clear: asking for the flag resets it, so a change is reported to one
				// reader only.
				bool hasDisplayChanged = m_HasDisplayChanged;
				m_HasDisplayChanged = false;
				return hasDisplayChanged;
			}
		}

		public override int SystemOrdinal
		{
			get
			{
				return 99;
			}
		}

		public override bool LockDataDimensions
		{
			get
			{
				return m_LockDataDimensions;
			}
			set
			{
				m_LockDataDimensions = value;
			}
		}

		/// <summary>
		/// IoNode is not set here; PostAllocInit and the Setpoint property reach the node later,
		/// and the Setpoint setter checks it for null.
		/// </summary>
		protected LResource CreateLogical(IoFunctionEnum Function, IoTypeEnum IoType, object MinPhysical, object MaxPhysical, string Label, string Description)
		{
			LResource lResource = new LResource();
			lResource.IoFunction = Function;
			lResource.IoType = IoType;
			lResource.MinPhysical = MinPhysical;
			lResource.MaxPhysical = MaxPhysical;
			lResource.Label = Label;
			lResource.Description = Description;
			return lResource;
		}

		protected void CreateIoFunctions()
		{
			// All three span 0 to 5 V physical, the same range as VSET_MIN and VSET_MAX; the set
			// point is the only output.
			m_Setpoint = CreateLogical(IoFunctionEnum.TempSetpoint, IoTypeEnum.IoAnalogOut, 0.0, 5.0, "Temp Set", "Temperature set point");
			m_SetTMon = CreateLogical(IoFunctionEnum.TempSetMonitor, IoTypeEnum.IoAnalogInSingleEnded, 0.0, 5.0, "SetT Mon", "Set point temperature monitor");
			m_ActTMon = CreateLogical(IoFunctionEnum.TempActualMonitor, IoTypeEnum.IoAnalogInSingleEnded, 0.0, 5.0, "ActT Mon", "Actual temperature monitor");
		}

		/// <summary>
		/// Needs ior.IoNode to be non-null.
		/// </summary>
		private void SetUnits(LResource ior, string pUnits, string lUnits, object pVal, object lVal)
		{
			ior.IoNode.PhysicalUnits = pUnits;
			ior.IoNode.LogicalUnits = lUnits;
			ior.IoNode.PhysicalValue = pVal;
			ior.IoNode.LogicalValue = lVal;
		}

		public LDTCxx20TC()
		{
			// The resources are created before anything else touches them; View stays null until
			// GetControl runs.
			CreateIoFunctions();
			ConfigActive = ConfigFactory();
			Interlock = false;
			m_HasDisplayChanged = false;
			HasBeenValidated = false;
		}

		public override bool GetIoRequirements(ref List<LResource> Reqs)
		{
			// The list is cleared first so it holds exactly these three resources. They are the
			// same instances, so whatever the caller sets on them, such as IoNode, is seen by this
			// object.
			Reqs.Clear();
			Reqs.Add(m_Setpoint);
			Reqs.Add(m_SetTMon);
			Reqs.Add(m_ActTMon);
			return true;
		}

		public override void PostAllocInit()
		{
			SetUnits(m_Setpoint, "V", "°C", 0.0, 0.0);
			SetUnits(m_SetTMon, "V", "°C", 0.0, 0.0);
			SetUnits(m_ActTMon, "V", "°C", 0.0, 0.0);
		}

		public override void StartIO(ref bool Interlock)
		{
			// Each call moves the stored value a quarter of the way toward the new reading:
			// starting at 0 V, readings of 4 V give 1.0, then 1.75, then 2.3125. The filtered
			// value is written back, so PhysicalValue holds the smoothed voltage.
			m_ActTMonV = IoFilter(m_ActTMonV, Convert.ToDouble(m_ActTMon.IoNode.PhysicalValue));
			m_SetTMonV = IoFilter(m_SetTMonV, Convert.ToDouble(m_SetTMon.IoNode.PhysicalValue));
			m_ActTMon.IoNode.PhysicalValue = m_ActTMonV;
			m_SetTMon.IoNode.PhysicalValue = m_SetTMonV;
			// The conversion throws when calibration is on and no sensor is set or the sensor
			// gives NaN. The exception is swallowed here, so LogicalValue keeps its previous
			// value.
			try
			{
				m_ActTMon.IoNode.LogicalValue = ToTemp(m_ActTMonV);
			}
			catch
			{
			}
			try
			{
				m_SetTMon.IoNode.LogicalValue = ToTemp(m_SetTMonV);
			}
			catch
			{
			}
			// Interlock here is the ref parameter, not the property: the caller gets the limit
			// result, and m_Interlock is left as it was.
			Interlock = IsBeyondTempLimit;
			View.UpdateMonitors();
		}

		public LDTC_TCConfig ConfigFactory()
		{
			// Returns a new object on each call, with the 0 to 5 V range, so callers can change it
			// freely.
			return new LDTC_TCConfig(0.0, 5.0);
		}

		private double IoFilter(double Current, double NewVal, int Scale)
		{
			// Scale must not be zero; with Scale 1 the result is just NewVal.
			return (Current * (double)(Scale - 1) + NewVal) / (double)Scale;
		}

		private double IoFilter(double Current, double NewVal)
		{
			return IoFilter(Current, NewVal, 4);
		}

		public override bool ApplyValidatedConfig()
		{
			if (!HasBeenValidated)
			{
				// Refuses unless the last ValidateConfig succeeded.
				return false;
			}
			View.ApplyConfig(ConfigTemp);
			HasBeenValidated = false;
			return true;
		}

		public bool Interlock
		{
			get
			{
				return m_Interlock;
			}
			private set
			{
				m_Interlock = value;
			}
		}

		public LDTC_TCConfig.LDTCSourceEnum SetSource
		{
			get
			{
				return ConfigActive.SetSource;
			}
			set
			{
				ConfigActive.SetSource = value;
			}
		}

		public double SetTMonV
		{
			get
			{
				return m_SetTMonV;
			}
		}

		public double SetTMonT
		{
			get
			{
				return Convert.ToDouble(m_SetTMon.IoNode.LogicalValue);
			}
		}

		public double ActTMonV
		{
			get
			{
				return m_ActTMonV;
			}
		}

		public double ActTMonT
		{
			get
			{
				return Convert.ToDouble(m_ActTMon.IoNode.LogicalValue);
			}
		}

		public double Setpoint
		{
			get
			{
				return ConfigActive.Setpoint;
			}
			set
			{
				// Before a node is present the value is dropped, and ConfigActive keeps its old
				// set point.
				if (m_Setpoint.IoNode == null)
				{
					return;
				}
				m_Setpoint.IoNode.LogicalValue = value;
				// FromTemp can throw when calibration is on. The logical value has already been
				// written by then, but the physical value and ConfigActive have not.
				m_Setpoint.IoNode.PhysicalValue = FromTemp(value);
				ConfigActive.Setpoint = value;
			}
		}

		public double SetpointPhysical
		{
			get
			{
				// Returns 0.0 until the set-point node exists.
				double result = 0.0;
				if (m_Setpoint.IoNode != null)
				{
					result = Convert.ToDouble(m_Setpoint.IoNode.PhysicalValue);
				}
				return result;
			}
		}

		public double TempLimitHigh
		{
			get
			{
				return ConfigActive.TLimHigh;
			}
			set
			{
				ConfigActive.TLimHigh = value;
			}
		}

		public double TempLimitLow
		{
			get
			{
				return ConfigActive.TLimLow;
			}
			set
			{
				ConfigActive.TLimLow = value;
			}
		}

		public bool IsBeyondTempLimit
		{
			get
			{
				// Both limits are exclusive. With limits of 10 and 40, a reading of exactly 40.0
				// is in range and 40.1 is beyond.
				double actTMonT = ActTMonT;
				if (actTMonT > TempLimitHigh)
				{
					return true;
				}
				if (actTMonT < TempLimitLow)
				{
					return true;
				}
				return false;
			}
		}

		private bool ParseXmlToConfig(XmlNode Data, LDTC_TCConfig Cfg)
		{
			// The lookup is case-sensitive; any other text makes the indexer below throw.
			Dictionary<string, LDTC_TCConfig.LDTCSourceEnum> dictionary = new Dictionary<string, LDTC_TCConfig.LDTCSourceEnum>();
			dictionary.Add("internal", LDTC_TCConfig.LDTCSourceEnum.Internal);
			dictionary.Add("external", LDTC_TCConfig.LDTCSourceEnum.External);
			Dictionary<string, LDTC_TCConfig.LDTCSourceEnum> dictionary2 = dictionary;
			XmlDocument xmlDocument = CreateXmlDocument();
			// Data is copied into a new document as its root, so it can be checked against the
			// schema on its own.
			xmlDocument.AppendChild(xmlDocument.ImportNode(Data, true));
			if (!IsDocumentValid(xmlDocument))
			{
				return false;
			}
			foreach (XmlNode childNode in xmlDocument.DocumentElement.ChildNodes)
			{
				// Only the first child's value is read. An empty element gives an empty string,
				// which fails the number parses below.
				string text = ((childNode.FirstChild != null) ? childNode.FirstChild.Value : "");
				string name;
				if ((name = childNode.Name) != null)
				{
					switch (name)
					{
					case "sensor":
						Cfg.Sensor = text;
						break;
					case "setpoint":
						// The parses write straight into the Cfg fields. On failure Cfg is left
						// partly filled, but HasBeenValidated then stays false, so it is never
						// applied.
						if (!double.TryParse(text, NumberStyles.Number, Language, out Cfg.Setpoint))
						{
							return false;
						}
						break;
					case "tlimhigh":
						if (!double.TryParse(text, NumberStyles.Number, Language, out Cfg.TLimHigh))
						{
							return false;
						}
						break;
					case "tlimlow":
						if (!double.TryParse(text, NumberStyles.Number, Language, out Cfg.TLimLow))
						{
							return false;
						}
						break;
					case "usecal":
						// XmlConvert accepts true, false, 1 or 0 and throws on any other text.
						Cfg.UseCalibration = XmlConvert.ToBoolean(text);
						break;
					case "setsource":
						Cfg.SetSource = dictionary2[text];
						break;
					}
				}
			}
			return true;
		}

		private bool IsDocumentValid(XmlDocument Doc)
		{
			try
			{
				// The root must use DeviceClass as its namespace, so each subclass accepts only
				// documents tagged with its own class string.
				if (Doc.DocumentElement.NamespaceURI != DeviceClass)
				{
					return false;
				}
				// The schema text is looked up by name in the assembly resources. Any failure,
				// such as a missing resource, an unreadable schema or a validation error (which
				// throws because no handler is given), ends in the catch and returns false.
				ResourceManager resourceManager = new ResourceManager("Fenlerio.UsbKit.Properties.Resources", typeof(LDTCxx20TC).Assembly);
				Doc.Schemas.Add(XmlSchema.Read(new StringReader(resourceManager.GetString(DEVICE_SCHEMA_RESOURCE)), null));
				Doc.Validate(null);
				return true;
			}
			catch
			{
				return false;
			}
		}

		public override bool GetConfigDocument(out XmlElement Config)
		{
			// These are the reverse of the parse maps, so a written document reads back to the
			// same source and calibration flag.
			Dictionary<LDTC_TCConfig.LDTCSourceEnum, string> dictionary = new Dictionary<LDTC_TCConfig.LDTCSourceEnum, string>();
			dictionary.Add(LDTC_TCConfig.LDTCSourceEnum.External, "external");
			dictionary.Add(LDTC_TCConfig.LDTCSourceEnum.Internal, "internal");
			Dictionary<LDTC_TCConfig.LDTCSourceEnum, string> dictionary2 = dictionary;
			Dictionary<bool, string> dictionary3 = new Dictionary<bool, string>();
			dictionary3.Add(true, "true");
			dictionary3.Add(false, "false");
			Dictionary<bool, string> dictionary4 = dictionary3;
			XmlDocument xmlDocument = CreateXmlDocument(DeviceClass);
			Config = xmlDocument.DocumentElement;
			Config.AppendChild(AddXmlNode(xmlDocument, "sensor", ConfigActive.Sensor));
			// Numbers are written with the same en-US culture that ParseXmlToConfig reads them
			// with.
			Config.AppendChild(AddXmlNode(xmlDocument, "setpoint", ConfigActive.Setpoint.ToString(Language)));
			Config.AppendChild(AddXmlNode(xmlDocument, "tlimhigh", ConfigActive.TLimHigh.ToString(Language)));
			Config.AppendChild(AddXmlNode(xmlDocument, "tlimlow", ConfigActive.TLimLow.ToString(Language)));
			Config.AppendChild(AddXmlNode(xmlDocument, "usecal", dictionary4[ConfigActive.UseCalibration]));
			Config.AppendChild(AddXmlNode(xmlDocument, "setsource", dictionary2[ConfigActive.SetSource]));
			return true;
		}

		public override void ResetConfigToDefault()
		{
			// The reset goes through the view with new defaults, not through ConfigActive
			// directly.
			View.ApplyConfig(ConfigFactory());
		}

		public override bool ValidateConfig(XmlNode Data)
		{
			// Starts from defaults, so any element missing from the XML keeps its default value.
			ConfigTemp = ConfigFactory();
			HasBeenValidated = ParseXmlToConfig(Data, ConfigTemp);
			return HasBeenValidated;
		}

		public override Control GetControl()
		{
			// Each call replaces View, and the new view starts from defaults rather than from
			// ConfigActive.
			View = new LDTCxx20TCCtl(this);
			View.ApplyConfig(ConfigFactory());
			return View;
		}

		public override bool GetProductImage(out Image Img, ImageTypeEnum ImageType)
		{
			Img = null;
			Assembly executingAssembly = Assembly.GetExecutingAssembly();
			if (ImageType == ImageTypeEnum.ImageFull)
			{
				Img = Image.FromStream(executingAssembly.GetManifestResourceStream("Fenlerio.UsbKit.LDTC-USB5large-B.png"));
			}
			else
			{
				Img = Image.FromStream(executingAssembly.GetManifestResourceStream("Fenlerio.UsbKit.LDTC-USB5.png"));
			}
			return true;
		}

		public double ToTemp(double Voltage)
		{
			return ToTemp(Voltage, ActiveSensor);
		}

		public double ToTemp(double Voltage, TempSensor ts)
		{
			// With calibration off, voltage and temperature are the same number, so the logical
			// value equals the physical one.
			if (UseCalibration)
			{
				if (ts == null)
				{
					throw new Exception("No sensor was selected.");
				}
				double num = ts.SourceUnitsToTemp(Voltage);
				// A NaN from the sensor becomes an exception that shows the voltage to three
				// decimals.
				if (double.IsNaN(num))
				{
					string message = string.Format("The voltage '{0:N3}' could not be converted to temperature for the sensor '{1}'.", Voltage, ts.Name);
					throw new Exception(message);
				}
				return num;
			}
			return Voltage;
		}

		public double FromTemp(double Temp)
		{
			return FromTemp(Temp, ActiveSensor);
		}

		public double FromTemp(double Temp, TempSensor ts)
		{
			if (UseCalibration)
			{
				if (ts == null)
				{
					throw new Exception("No sensor was selected.");
				}
				double num = ts.TempToSourceUnits(Temp);
				if (double.IsNaN(num))
				{
					string message = string.Format("The temperature '{0:N3}' could not be converted to voltage for the sensor '{1}'.", Temp, ts.Name);
					throw new Exception(message);
				}
				return num;
			}
			return Temp;
		}

		public bool GetSensorList(List<TempSensor> Sensors)
		{
			Sensors.Clear();
			// The list is cleared first so it holds only what KitData returns.
			return KitData.GetSensorList(ref Sensors);
		}

		public TempSensor GetActiveSensor()
		{
			return ActiveSensor;
		}

		public string TempSensor
		{
			get
			{
				return ConfigActive.Sensor;
			}
			set
			{
				bool flag = false;
				List<TempSensor> list = new List<TempSensor>();
				GetSensorList(list);
				// Matching is by exact name and the first match wins. If nothing matches,
				// ActiveSensor keeps its earlier sensor, calibration is switched off, and the
				// unmatched name is still stored.
				foreach (TempSensor item in list)
				{
					if (item.Name == value)
					{
						ActiveSensor = item;
						flag = true;
						break;
					}
				}
				if (!flag)
				{
					UseCalibration = false;
				}
				ConfigActive.Sensor = value;
			}
		}

		public bool UseCalibration
		{
			get
			{
				return ConfigActive.UseCalibration;
			}
			set
			{
				ConfigActive.UseCalibration = value;
			}
		}

		/// <summary>
		/// The default schema resource; subclasses override it to use their own schema.
		/// </summary>
		protected virtual string DEVICE_SCHEMA_RESOURCE
		{
			get
			{
				return "LDTC_TC_SCHEMA_IMPL";
			}
		}
	}
}
