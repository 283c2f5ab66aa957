/*
 * Adapts a laser driver to the DeviceView host: it declares four logical I/O resources (setpoint
 * out, current and power monitors in, enable out), converts between their physical volts and
 * logical units, and keeps an active configuration that is written to and read from a namespaced
 * XML element. The host is expected to call GetIoRequirements, then PostAllocInit once each
 * resource has its IoNode, then GetControl, and then StartIO repeatedly to refresh the monitors
 * and the view. Loading a configuration has two phases: ValidateConfig parses into a temporary
 * config, and ApplyValidatedConfig hands that config to the view once.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Globalization;
using System.Xml.Schema;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Drawing;

namespace Fenlerio.UsbKit {
    public class LDTC1020LD : DeviceView {
        private const string IMAGE_SMALL = @"Fenlerio.UsbKit.LDTC-USB5.png";
        private const string IMAGE_LARGE = @"Fenlerio.UsbKit.LDTC-USB5large-B.png";
        private const string DEVICE_SCHEMA_RESOURCE = "LDTC1020LD_SCHEMA_IMPL";
        private const string DEVICE_CLASS = "http://www.soldanor.com/schema/prod/LDTC1020LD-1.0";
        /// <summary>
        /// Weight of the averaging filter: each new sample contributes one quarter of the result
        /// and the previous value three quarters.
        /// </summary>
        private const int DEFAULT_FILTER_SCALE = 4;
        private const double ILD_MAX = 1;
        /// <summary>
        /// Both ranges share the same value, so TransformPmon scales identically whichever Range is
        /// selected.
        /// </summary>
        private const double IPD_MAX_LOW = 1000.0e-6;
        private const double IPD_MAX_HIGH = 1000.0e-6;
        private const double VSET_MAX = 2.0;
        /// <summary>
        /// Monitor volts times 0.5 give amps, so a full-scale 2.0 V reading maps to 1.0 A, matching
        /// ILD_MAX.
        /// </summary>
        private const double XFER_IMON = 0.5;
        private const double XFER_VSET = 0.5;
        private const string FORMAT_CURRENT = "N0";
        private const string FORMAT_POWER = "N0";
        /// <summary>
        /// Null until GetControl runs; StartIO, ApplyValidatedConfig and ResetConfigToDefault
        /// dereference it, so they require GetControl to have been called first.
        /// </summary>
        private LDTC1020LDCtl View;
        private LResource m_Setpoint, m_Imon, m_Pmon, m_Enable;
        /// <summary>
        /// ConfigActive backs the public properties and GetConfigDocument; ConfigTemp only holds a
        /// parse result between ValidateConfig and ApplyValidatedConfig.
        /// </summary>
        LDTC_LDConfig ConfigActive;
        LDTC_LDConfig ConfigTemp;
        bool m_Interlock, m_LockDataDimensions, m_HasDisplayChanged, HasBeenValidated;
        /// <summary>
        /// Resources are created here without IoNodes; the host attaches those later, which is why
        /// most accessors check IoNode for null.
        /// </summary>
        public LDTC1020LD()
            : base() {
            this.CreateIoFunctions();
            this.ConfigActive = ConfigFactory();
            this.HasBeenValidated = false;
        }
        /// <summary>
        /// Builds an unallocated resource that carries only its function, I/O type, physical limits
        /// and labels; the host later attaches the IoNode.
        /// </summary>
        protected LResource CreateLogical(IoFunctionEnum fn, IoTypeEnum ioType, object min, object max, string lbl, string desc) {
            LResource resource = new LResource();
            resource.IoFunction = fn;
            resource.IoType = ioType;
            resource.MinPhysical = min;
            resource.MaxPhysical = max;
            resource.Label = lbl;
            resource.Description = desc;
            return resource;
        }
        protected void CreateIoFunctions() {
            m_Setpoint = CreateLogical(IoFunctionEnum.LaserSetpoint, IoTypeEnum.IoAnalogOut, 0.0d, VSET_MAX, "Laser Setpt", "Set point value in units of PD or LD feedback depending on feedback mode");
            m_Imon = CreateLogical(IoFunctionEnum.LaserCurrentMonitor, IoTypeEnum.IoAnalogInSingleEnded, 0.0d, VSET_MAX, "Laser IMon", "Laser diode actual current in units of amps");
            m_Pmon = CreateLogical(IoFunctionEnum.LaserPowerMonitor, IoTypeEnum.IoAnalogInSingleEnded, 0.0d, 5.0d, "Laser PMon", "Photodiode power feedback monitor");
            m_Enable = CreateLogical(IoFunctionEnum.LaserEnable, IoTypeEnum.IoDigitalOut, false, true, "Laser Enable", "Asserts the state of the laser driver's remote enable input");
        }
        /// <summary>
        /// Requires ior.IoNode to be non-null, so it is only usable after the host has allocated
        /// the resources.
        /// </summary>
        private void SetUnits(LResource ior, string pUnits, string lUnits, object pVal, object lVal) {
            ior.IoNode.PhysicalUnits = pUnits;
            ior.IoNode.LogicalUnits = lUnits;
            ior.IoNode.PhysicalValue = pVal;
            ior.IoNode.LogicalValue = lVal;
        }
        /// <summary>
        /// Each call returns a new instance, so ValidateConfig, ResetConfigToDefault and GetControl
        /// never share or mutate a config object.
        /// </summary>
        public LDTC_LDConfig ConfigFactory() {
            LDTC_LDConfig _return = new LDTC_LDConfig(ILD_MAX, IPD_MAX_LOW, IPD_MAX_HIGH, FORMAT_CURRENT, FORMAT_POWER);
            _return.UIEnablePDRange = false;
            return _return;
        }
        /// <summary>
        /// Converts monitor volts to amps, smooths the result against the previous logical value
        /// (read back through Imon), and rounds it to three decimals. Example: with a previous
        /// value of 0.400 and a reading of 1.0 V, the new sample is 0.5, giving (0.4*3 + 0.5)/4 =
        /// 0.425.
        /// </summary>
        private void TransformImon() {
            double ival = 0.0, oval = 0.0;
            if (m_Imon.IoNode == null) {
                return;
            }
            ival = Convert.ToDouble(m_Imon.IoNode.PhysicalValue);
            oval = IoFilter(this.Imon, ival * XFER_IMON);
            oval = Math.Round(oval * 1000.0) / 1000.0;
            m_Imon.IoNode.LogicalValue = oval;
        }
        private void TransformPmon() {
            // xnum is 2.0 / 1000e-6 = 2000, so the photodiode reading in volts is divided by 2000
            // before filtering. Example: starting from 0 with a 2.0 V reading, the sample is
            // 0.001, and the filter gives 0.00025, rounded to six decimals.
            double ival = 0.0, xfer = this.Range == LDTC_LDConfig.PDRangeEnum.RangeHigh ? IPD_MAX_HIGH : IPD_MAX_LOW, xnum = VSET_MAX / xfer, oval = 0.0;
            if (m_Pmon.IoNode == null) {
                return;
            }
            ival = Convert.ToDouble(m_Pmon.IoNode.PhysicalValue);
            oval = IoFilter(this.Pmon, ival / xnum);
            oval = Math.Round(oval * 1000000.0) / 1000000.0;
            m_Pmon.IoNode.LogicalValue = oval;
        }
        /// <summary>
        /// Exponential moving average that keeps (Scale-1)/Scale of the old value. With Scale 4,
        /// Current 1.0 and NewVal 2.0, the result is (3 + 2)/4 = 1.25. A Scale of 1 returns NewVal
        /// unchanged.
        /// </summary>
        private double IoFilter(double Current, double NewVal, int Scale) {
            return ((Current * (Scale - 1)) + NewVal) / Scale;
        }
        private double IoFilter(double Current, double NewVal) {
            return IoFilter(Current, NewVal, DEFAULT_FILTER_SCALE);
        }
        #region DeviceView
        public override string Description {
            get { return @"1000 mA chassis-mount laser driver"; }
        }
        public override DeviceViewType DeviceType {
            get { return DeviceViewType.LaserDriver; }
        }
        public override string DeviceClass {
            get { return DEVICE_CLASS; }
        }
        public override string DisplayName {
            get { return @"LDTC1020"; }
        }
        /// <summary>
        /// Reading the property clears the flag, so each change is reported to only one caller.
        /// </summary>
        public override bool HasDisplayChanged {
            get {
                bool d = m_HasDisplayChanged;
                m_HasDisplayChanged = false;
                return d;
            }
        }
        public override int SystemOrdinal {
            get { return 99; }
        }
        public override bool LockDataDimensions {
            get { return this.m_LockDataDimensions; }
            set { this.m_LockDataDimensions = value; }
        }
        /// <summary>
        /// Clears the caller's list and then fills it with the four resources in a fixed order; it
        /// always returns true.
        /// </summary>
        public override bool GetIoRequirements(ref List<LResource> Reqs) {
            Reqs.Clear();
            Reqs.Add(this.m_Setpoint);
            Reqs.Add(this.m_Imon);
            Reqs.Add(this.m_Pmon);
            Reqs.Add(this.m_Enable);
            return true;
        }
        /// <summary>
        /// Must run after the host has assigned IoNodes. Every resource is given physical volts,
        /// and each logical unit is set to amps or µA; the enable output has no units.
        /// </summary>
        public override void PostAllocInit() {
            SetUnits(m_Setpoint, @"V", @"A", 0.0, 0.0);
            SetUnits(m_Imon, @"V", @"A", 0.0, 0.0);
            SetUnits(m_Pmon, @"V", @"µA", 0.0, 0.0);
            SetUnits(m_Enable, @"", @"", 0.0, 0.0);
        }
        /// <summary>
        /// Stores the interlock state for the Interlock property without writing back through the
        /// ref parameter. The transforms run before UpdateMonitors so that the view reads this
        /// cycle's filtered values.
        /// </summary>
        public override void StartIO(ref bool Interlock) {
            this.Interlock = Interlock;
            TransformImon();
            TransformPmon();
            View.UpdateMonitors();
        }
        /// <summary>
        /// Fails unless the last ValidateConfig succeeded. Clearing the flag means one successful
        /// validation can be applied only once.
        /// </summary>
        public override bool ApplyValidatedConfig() {
            if (HasBeenValidated == false) {
                return false;
            }
            View.ApplyConfig(ConfigTemp);
            HasBeenValidated = false;
            return true;
        }
        public override bool GetConfigDocument(out XmlElement Config) {
            return CreateXMLFromConfig(out Config, this.ConfigActive);
        }
        /// <summary>
        /// Drives the laser enable off when the control closes; the Enable setter writes to the
        /// IoNode without a null check.
        /// </summary>
        public override void PreCloseControl() {
            base.PreCloseControl();
            this.Enable = false;
        }
        public override void ResetConfigToDefault() {
            this.View.ApplyConfig(ConfigFactory());
        }
        /// <summary>
        /// A new ConfigTemp is built on each call, so the result of a failed parse is left behind
        /// and HasBeenValidated stays false.
        /// </summary>
        public override bool ValidateConfig(XmlNode Data) {
            this.ConfigTemp = this.ConfigFactory();
            this.HasBeenValidated = this.ParseXMLToConfig(Data, this.ConfigTemp);
            return this.HasBeenValidated;
        }
        /// <summary>
        /// Each call creates a new view and replaces View, then loads factory defaults into it.
        /// </summary>
        public override Control GetControl() {
            View = new LDTC1020LDCtl(this);
            this.View.ApplyConfig(this.ConfigFactory());
            return View;
        }
        /// <summary>
        /// Always returns true; if loading fails, the failure surfaces as an exception from the
        /// resource stream or from Image.FromStream.
        /// </summary>
        public override bool GetProductImage(out System.Drawing.Image Img, ImageTypeEnum ImageType) {
            Img = null;
            Assembly asm = Assembly.GetExecutingAssembly();
            if (ImageType == ImageTypeEnum.ImageFull) {
                Img = System.Drawing.Image.FromStream(asm.GetManifestResourceStream(IMAGE_LARGE));
            } else {
                Img = System.Drawing.Image.FromStream(asm.GetManifestResourceStream(IMAGE_SMALL));
            }
            return true;
        }
        #endregion
        /// <summary>
        /// Imports the node into a fresh document so that the namespace and schema checks apply to
        /// it alone. Child elements are then read by name, and unknown names are skipped. Numbers
        /// are parsed with the en-US culture, and a failed parse leaves 0. The boolean fields are
        /// written directly on Cfg, where a failed parse stores false.
        /// </summary>
        private bool ParseXMLToConfig(XmlNode Elt, LDTC_LDConfig Cfg) {
            // Lookup keys are lowercase and case-sensitive, and must match the strings written by
            // CreateXMLFromConfig.
            Dictionary<string, LDTC_LDConfig.PDRangeEnum> rangeLookup = new Dictionary<string, LDTC_LDConfig.PDRangeEnum>();
            rangeLookup.Add("high", LDTC_LDConfig.PDRangeEnum.RangeHigh);
            rangeLookup.Add("low", LDTC_LDConfig.PDRangeEnum.RangeLow);
            Dictionary<string, LDTC_LDConfig.FBModeEnum> modeLookup = new Dictionary<string, LDTC_LDConfig.FBModeEnum>();
            modeLookup.Add("current", LDTC_LDConfig.FBModeEnum.Current);
            modeLookup.Add("power", LDTC_LDConfig.FBModeEnum.Power);
            CultureInfo cultureEnglishUS = new CultureInfo("en-US");
            XmlDocument doc = CreateXmlDocument();
            doc.AppendChild(doc.ImportNode(Elt, true));
            if (IsDocumentValid(doc) == false) {
                return false;
            }
            double setpoint = 0.0;
            double trimpot = 0.0;
            double tf = 0.0;
            LDTC_LDConfig.FBModeEnum mode = LDTC_LDConfig.FBModeEnum.Current;
            LDTC_LDConfig.PDRangeEnum range = LDTC_LDConfig.PDRangeEnum.RangeHigh;
            string tvalue;
            // Locals keep their defaults (Current mode, high range, 0.0) for any element that is
            // absent.
            foreach (XmlNode child in doc.DocumentElement.ChildNodes) {
                tvalue = child.FirstChild.Value;
                switch (child.Name) {
                    case "fbmode":
                        mode = modeLookup[tvalue];
                        break;
                    case "pdrange":
                        range = rangeLookup[tvalue];
                        break;
                    case "trimpot":
                        double.TryParse(tvalue, NumberStyles.Any, cultureEnglishUS, out trimpot);
                        break;
                    case "pdxfer":
                        double.TryParse(tvalue, NumberStyles.Any, cultureEnglishUS, out tf);
                        break;
                    case "setpt":
                        double.TryParse(tvalue, NumberStyles.Any, cultureEnglishUS, out setpoint);
                        break;
                    case "enable":
                        bool.TryParse(tvalue, out Cfg.Enabled);
                        break;
                    case "computepower":
                        bool.TryParse(tvalue, out Cfg.EnablePDConversion);
                        break;
                    case "ignoretlim":
                        bool.TryParse(tvalue, out Cfg.IgnoreTempLimit);
                        break;
                }
            }
            // The config setters may throw. Any exception is reported to the user and the parse
            // fails. Cfg may be left partly updated, but it is the temporary from ValidateConfig,
            // so ConfigActive is untouched.
            try {
                Cfg.PDTransferFunction = tf;
                Cfg.Mode = mode;
                Cfg.Range = range;
                Cfg.Trimpot = trimpot;
                Cfg.Setpoint = setpoint;
            } catch (Exception e) {
                string msg = string.Format("The specified configuration file had the following error:\n\n{0}", e.Message);
                MessageBox.Show(this.View, msg, "Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
            return true;
        }
        /// <summary>
        /// Mirrors ParseXMLToConfig using the same element names. Numbers are written in en-US "e"
        /// format, where 0.5 becomes "5.000000e-001", and booleans are lowercased to "true" or
        /// "false" so they parse back. Elt refers to the root element, which receives the children
        /// after it is assigned.
        /// </summary>
        private bool CreateXMLFromConfig(out XmlElement Elt, LDTC_LDConfig Cfg) {
            Dictionary<LDTC_LDConfig.PDRangeEnum, string> rangeLookup = new Dictionary<LDTC_LDConfig.PDRangeEnum, string>();
            rangeLookup.Add(LDTC_LDConfig.PDRangeEnum.RangeLow, "low");
            rangeLookup.Add(LDTC_LDConfig.PDRangeEnum.RangeHigh, "high");
            Dictionary<LDTC_LDConfig.FBModeEnum, string> modeLookup = new Dictionary<LDTC_LDConfig.FBModeEnum, string>();
            modeLookup.Add(LDTC_LDConfig.FBModeEnum.Current, "current");
            modeLookup.Add(LDTC_LDConfig.FBModeEnum.Power, "power");
            CultureInfo cultureEnglishUS = new CultureInfo("en-US");
            XmlDocument doc = CreateXmlDocument(DEVICE_CLASS);
            Elt = doc.DocumentElement;
            doc.DocumentElement.AppendChild(AddXmlNode(doc, "fbmode", modeLookup[Cfg.Mode]));
            doc.DocumentElement.AppendChild(AddXmlNode(doc, "pdrange", rangeLookup[Cfg.Range]));
            doc.DocumentElement.AppendChild(AddXmlNode(doc, "trimpot", Cfg.Trimpot.ToString("e", cultureEnglishUS)));
            doc.DocumentElement.AppendChild(AddXmlNode(doc, "pdxfer", Cfg.PDTransferFunction.ToString("e", cultureEnglishUS)));
            doc.DocumentElement.AppendChild(AddXmlNode(doc, "setpt", Cfg.Setpoint.ToString("e", cultureEnglishUS)));
            doc.DocumentElement.AppendChild(AddXmlNode(doc, "enable", Cfg.Enabled.ToString().ToLower()));
            doc.DocumentElement.AppendChild(AddXmlNode(doc, "computepower", Cfg.EnablePDConversion.ToString().ToLower()));
            doc.DocumentElement.AppendChild(AddXmlNode(doc, "ignoretlim", Cfg.IgnoreTempLimit.ToString().ToLower()));
            return true;
        }
        /// <summary>
        /// The namespace must equal DEVICE_CLASS before the schema is loaded from the resources.
        /// Validate with a null handler throws on the first schema error; that exception, and any
        /// failure while loading the schema, is caught and turned into false.
        /// </summary>
        private bool IsDocumentValid(XmlDocument Doc) {
            try {
                if (Doc.DocumentElement.NamespaceURI != DEVICE_CLASS) {
                    return false;
                }
                ResourceManager res = new ResourceManager("Fenlerio.UsbKit.Properties.Resources", this.GetType().Assembly);
                Doc.Schemas.Add(XmlSchema.Read(new StringReader(res.GetString(DEVICE_SCHEMA_RESOURCE)), null));
                Doc.Validate(null);
                return true;
            } catch {
                return false;
            }
        }
        #region V1 API
        /// <summary>
        /// Returns the last filtered value from TransformImon, or 0 before the IoNode is allocated.
        /// </summary>
        public double Imon {
            get {
                return this.m_Imon.IoNode == null ? 0 : Convert.ToDouble(this.m_Imon.IoNode.LogicalValue);
            }
        }
        public double Pmon {
            get {
                return this.m_Pmon.IoNode == null ? 0 : Convert.ToDouble(this.m_Pmon.IoNode.LogicalValue);
            }
        }
        /// <summary>
        /// If the IoNode is not yet allocated, the setter silently discards the value. Otherwise it
        /// drives the output to VSET_MAX scaled by Differential/MaxSetpoint; for example, a
        /// Differential equal to MaxSetpoint gives 2.0 V.
        /// </summary>
        public double Trimpot {
            get {
                return ConfigActive.Trimpot;
            }
            set {
                if (this.m_Setpoint.IoNode == null) {
                    return;
                }
                ConfigActive.Trimpot = value;
                this.m_Setpoint.IoNode.PhysicalValue = (VSET_MAX * ConfigActive.Differential) / ConfigActive.MaxSetpoint;
            }
        }
        /// <summary>
        /// Same IoNode guard and voltage formula as Trimpot, but it also records the requested
        /// setpoint as the logical value.
        /// </summary>
        public double Setpoint {
            get {
                return ConfigActive.Setpoint;
            }
            set {
                if (this.m_Setpoint.IoNode == null) {
                    return;
                }
                ConfigActive.Setpoint = value;
                this.m_Setpoint.IoNode.LogicalValue = value;
                this.m_Setpoint.IoNode.PhysicalValue = (VSET_MAX * ConfigActive.Differential) / ConfigActive.MaxSetpoint;
            }
        }
        public string SetpointUnits {
            get {
                return ConfigActive.Mode == LDTC_LDConfig.FBModeEnum.Current ? "mA" : "µA";
            }
        }
        /// <summary>
        /// The physical output is the inverse of the logical state: enabling writes false. Unlike
        /// Setpoint, this setter has no IoNode null check.
        /// </summary>
        public bool Enable {
            get {
                return ConfigActive.Enabled;
            }
            set {
                ConfigActive.Enabled = value;
                this.m_Enable.IoNode.LogicalValue = value;
                this.m_Enable.IoNode.PhysicalValue = !value;
            }
        }
        /// <summary>
        /// Only StartIO assigns this value, so it reflects the interlock passed on the most recent
        /// I/O cycle.
        /// </summary>
        public bool Interlock {
            get {
                return m_Interlock;
            }
            private set {
                m_Interlock = value;
            }
        }
        public double PDTransferFunction {
            get {
                return ConfigActive.PDTransferFunction;
            }
            set {
                ConfigActive.PDTransferFunction = value;
            }
        }
        public bool IgnoreTempLimit {
            get {
                return ConfigActive.IgnoreTempLimit;
            }
            set {
                ConfigActive.IgnoreTempLimit = value;
            }
        }
        public bool EnablePDConversion {
            get {
                return ConfigActive.EnablePDConversion;
            }
            set {
                ConfigActive.EnablePDConversion = value;
            }
        }
        /// <summary>
        /// Scales the filtered monitor by the configured transfer function; for example, a Pmon of
        /// 0.00025 with a transfer function of 1000 gives 0.25.
        /// </summary>
        public double PDPower {
            get {
                return Pmon * PDTransferFunction;
            }
        }
        public LDTC_LDConfig.FBModeEnum Mode {
            get {
                return ConfigActive.Mode;
            }
            set {
                ConfigActive.Mode = value;
            }
        }
        public LDTC_LDConfig.PDRangeEnum Range {
            get {
                return ConfigActive.Range;
            }
            set {
                ConfigActive.Range = value;
            }
        }
        public double MaxSetpoint {
            get {
                return ConfigActive.MaxSetpoint;
            }
        }
        #endregion
    }
}
