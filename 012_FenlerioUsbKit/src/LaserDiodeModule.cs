/*
 * Models a laser-diode driver module: LDTC_LDConfig holds the laser settings and keeps trimpot,
 * setpoint and their difference consistent, and LDTC_TCConfig holds temperature-controller
 * settings with a fixed voltage range. LaserDiodeModule, a DeviceView, declares four I/O resources
 * (setpoint out, current and power monitors in, enable out) and gets the nodes behind them after
 * allocation. It scales and smooths the raw monitor readings into logical values. It turns the
 * active config's trimpot-to-setpoint difference into the analog setpoint voltage. Settings reach
 * it through a two-step validate-then-apply XML cycle, and the active config is written back out
 * as XML.
 */
using System;
using System.Resources;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Schema;
using System.Drawing;
using System.Drawing.Imaging;
using System.Reflection;
using System.Globalization;
using System.ComponentModel;
using System.Collections.Generic;

namespace Fenlerio.UsbKit
{
    /// <summary>
    /// Stores laser settings where Setpoint never falls below Trimpot and Differential holds the
    /// distance between them; MaxSetpoint, which depends on Mode and Range, bounds the setpoint.
    /// </summary>
    public class LDTC_LDConfig 
    {
        //MEMBERS
        #region "Data Members"

        public enum FBModeEnum 
        {
            Current,
            Power
        };

        public enum PDRangeEnum 
        {
            RangeLow,
            RangeHigh
        };

        public bool     Enabled;
        public bool     EnablePDConversion;
        public bool     IgnoreTempLimit;
        public string   FormatLD;
        public string   FormatPD;
        public bool     UIEnablePDRange;
        public bool     UIEnableLocalSwitch;

        /// <summary>
        /// Backing fields are written directly only where Mode or Range rescale; elsewhere they go
        /// through the checking setters.
        /// </summary>
        private double          m_PDTransferFunction;
        private double          m_Trimpot;
        private PDRangeEnum     m_Range;
        private FBModeEnum      m_Mode;
        private double          m_Differential;
        private double          m_Setpoint;
        private double          m_Limit;

        /// <summary>
        /// Fixed ceilings given to the constructor; MaxSetpoint picks one of them according to Mode
        /// and Range.
        /// </summary>
        private double  m_ILDmax;
        private double  m_IPDmax_low;
        private double  m_IPDmax_high;

        #endregion

        //CONSTRUCTORS
        #region "Constructors"
        public LDTC_LDConfig(double ildmax, double ipdmaxl, double ipdmaxh, string fld, string fpd)
        {
            // The maxima are assigned first because the Mode, Trimpot and Setpoint setters below
            // read MaxSetpoint.
            ILDmax                  = ildmax;
            IPDmax_low              = ipdmaxl;
            IPDmax_high             = ipdmaxh;
            // Mode and Range are still at their enum defaults here, so both assignments return
            // early without rescaling.
            Mode                    = FBModeEnum.Current;
            Range                   = PDRangeEnum.RangeLow;
            PDTransferFunction      = 1.0;
            EnablePDConversion      = false;
            Enabled                 = false;
            Trimpot                 = 0.0;
            Setpoint                = 0.0;
            FormatLD                = fld;
            FormatPD                = fpd;
            UIEnablePDRange         = false;
            UIEnableLocalSwitch     = false;
        }
        #endregion

        //ACCESSORS
        #region "Properties"
        public double PDTransferFunction 
        {
            get { return this.m_PDTransferFunction; }
            set { 
                // Zero is rejected as well as negatives.
                if(value <= 0.0) {
                    throw(new Exception("The PD transfer function must be > 0."));
                }
                this.m_PDTransferFunction = value;
            }
        }

        public double Trimpot
        {
            get { return this.m_Trimpot; }
            set {
                // A Trimpot above the current setpoint raises the setpoint to match, which leaves
                // Differential at 0; otherwise Differential is recomputed, e.g. setpoint 0.25 and
                // trimpot 0.1 give 0.15.
                if(value < 0.0) {
                    throw(new Exception("Trimpot value must be >= 0."));
                }
                this.m_Trimpot      = value;
                if(this.Setpoint < value) {
                    this.Setpoint   = value;
                } else {
                    this.Differential   = this.Setpoint - value;
                }                
            }
        }

        public PDRangeEnum Range 
        {
            get { return this.m_Range; }
            set { 
                // Setting the same range again is a no-op, so no rescale happens.
                if(this.m_Range == value) {
                    return;
                }
                this.m_Range                = value;
                // In current mode MaxSetpoint ignores Range, so the stored values need no change.
                if(this.Mode == FBModeEnum.Current) {
                    return;
                }
                // m_Range is already updated at this point, so both ratios and the rescale use the
                // new range's maximum, and the values go back through the checking setters.
                double  tp  = this.Trimpot / this.MaxSetpoint;
                double  sp  = this.Setpoint / this.MaxSetpoint;  
                // Clearing the backing fields first keeps the old values out of the comparisons
                // made by the Trimpot and Setpoint setters.
                this.m_Trimpot          = 0.0;
                this.m_Setpoint         = 0.0;
                this.m_Differential     = 0.0;
                this.Trimpot            = tp * this.MaxSetpoint;
                this.Setpoint           = sp * this.MaxSetpoint;
            }
        }

        public FBModeEnum Mode 
        {
            get { return this.m_Mode; }
            set {                 
                if(this.m_Mode == value) {
                    return;
                }
                // The ratios are taken before m_Mode changes, so they use the old maximum; e.g.
                // current mode with ILDmax 0.5, trimpot 0.1 and setpoint 0.25 gives 0.2 and 0.5,
                // which become 0.0002 and 0.0005 against a power-mode maximum of 0.001.
                double  tp  = this.Trimpot / this.MaxSetpoint;
                double  sp  = this.Setpoint / this.MaxSetpoint;  
                // Zeroing before the reassignment lets the Trimpot setter compare against 0 rather
                // than an old-scale setpoint.
                this.m_Trimpot          = 0.0;
                this.m_Setpoint         = 0.0;
                this.m_Differential     = 0.0;
                this.m_Mode             = value;
                this.Trimpot            = tp * this.MaxSetpoint;
                this.Setpoint           = sp * this.MaxSetpoint;
            }
        }

        public double Differential
        {
            get { return this.m_Differential; }
            // Only this class sets it, from the Trimpot and Setpoint setters.
            protected set { this.m_Differential = value; }
        }

        public double Setpoint 
        {
            get { return this.m_Setpoint; }
            set { 
                if(value < 0.0) {
                    throw(new Exception("The set point must be greater than 0."));
                } else if(value > this.MaxSetpoint) {
                    throw(new Exception("The specified set point current is too great."));
                }
                // A value below Trimpot is stored as Trimpot.
                if(value < this.Trimpot) {
                    this.m_Setpoint = this.Trimpot;
                } else {
                    this.m_Setpoint = value;
                }
                // Differential is computed from the value that was passed in, not from the stored
                // one.
                this.Differential = value - this.Trimpot;
            }
        }

        public double Limit 
        {
            get { return this.m_Limit; }
            set { 
                // Limit is bounded by ILDmax in every mode.
                if(value < 0.0) {
                    throw(new Exception("The current limit must be greater than 0."));
                } else if(value > this.ILDmax) {
                    throw(new Exception("The specified current limit is too great."));
                }
                this.m_Limit = value;
            }
        }

        public double ILDmax 
        {
            get { return this.m_ILDmax; }
            protected set { this.m_ILDmax = value; }
        }

        public double IPDmax_low 
        {
            get { return this.m_IPDmax_low; }
            protected set { this.m_IPDmax_low = value; }
        }

        public double IPDmax_high 
        {
            get { return this.m_IPDmax_high; }
            protected set { this.m_IPDmax_high = value; }
        }

        #endregion
        /// <summary>
        /// Current mode returns ILDmax; power mode returns the photodiode maximum for the selected
        /// Range.
        /// </summary>
        public virtual double MaxSetpoint
        {
            get
            {
                if (this.Mode == FBModeEnum.Current)
                {
                    return this.ILDmax;
                }
                else
                {
                    if (this.Range == PDRangeEnum.RangeHigh)
                    {
                        return this.IPDmax_high;
                    }
                    else
                    {
                        return this.IPDmax_low;
                    }
                }
            }
        }
    }

    /// <summary>
    /// Holds temperature-controller settings; the voltage bounds are fixed at construction because
    /// their setters are protected.
    /// </summary>
    public class LDTC_TCConfig 
    {
        //MEMBERS
        #region "Data Members"

        public enum LDTCSourceEnum {
            Internal,
            External
        };

        private double  m_MinVoltage;
        private double  m_MaxVoltage;
        
        public LDTCSourceEnum   SetSource;
        public double           Setpoint;
        public bool             UseCalibration;
        public double           TLimHigh;
        public double           TLimLow;
        public string           Sensor;

        #endregion

        //CONSTRUCTORS
        #region "Constructors"
        public LDTC_TCConfig(double min, double max) 
        {
            this.MinVoltage         = min;
            this.MaxVoltage         = max;
            this.Sensor             = "";
            this.UseCalibration     = false;
            // Setpoint and both temperature limits all start at 1.0, and the set source starts as
            // External.
            this.Setpoint           = 1.0;
            this.TLimHigh           = 1.0;
            this.TLimLow            = 1.0;
            this.SetSource          = LDTCSourceEnum.External;                
        }
        #endregion

        //ACCESSORS
        #region "Properties"

        public double MinVoltage 
        {
            get { return this.m_MinVoltage; }
            protected set { this.m_MinVoltage = value; }
        }

        public double MaxVoltage 
        {
            get { return this.m_MaxVoltage; }
            protected set { this.m_MaxVoltage = value; }
        }

        #endregion
    }

    /// <summary>
    /// Device view for the laser driver; the config maxima and the scaling constants come from
    /// virtual properties, so a subclass can change them by overriding.
    /// </summary>
    public class LaserDiodeModule : DeviceView {

        //MEMBERS
        #region "Data Members"

        private const string    DEVICE_CLASS        = "http://www.soldanor.com/schema/prod/LDTC0520LD-1.0";
        /// <summary>
        /// Weight of the running average: with 4, each new sample contributes a quarter.
        /// </summary>
        protected const int     DEFAULT_FILTER_SCALE = 4;
               
        /// <summary>
        /// Created only in GetControl; StartIO, ApplyValidatedConfig and ResetConfigToDefault
        /// dereference it.
        /// </summary>
        private LaserDiodeControl    View;

        //ioFunction related members
        private LResource       m_Setpoint;
        /// <summary>
        /// The monitor resources are inputs; their LogicalValue also holds the filter's previous
        /// output.
        /// </summary>
        private LResource       m_Imon;
        private LResource       m_Pmon;
        private LResource       m_Enable;
        
        //Config file related members
        private LDTC_LDConfig    ConfigActive;
        /// <summary>
        /// Filled by ValidateConfig and passed to the view by ApplyValidatedConfig.
        /// </summary>
        private LDTC_LDConfig    ConfigTemp; 

        //Logical members
        private bool            m_Interlock;    
        private bool            m_LockDataDimensions;
        private bool            m_HasDisplayChanged;
        private bool            HasBeenValidated;

        #endregion

        //CONSTRUCTORS & DESTRUCTOR
        #region "Constructors & Destructor"

        public LaserDiodeModule() 
        {
            // The resources must exist before GetIoRequirements hands them out.
            CreateIoFunctions();
            ConfigActive            = ConfigFactory();
            HasBeenValidated        = false;
            m_HasDisplayChanged     = false;				
            m_LockDataDimensions    = false;
        }

        #endregion

        //ABSTRACT PROPERTY IMPLEMENTATION & ACCESSORS
        #region "Abstract Property Implementation"

        //The LDTC would not exist in the USB instrument context.  Only in the Bench context.
        public override string Description 
        {
            get { return("500 mA chassis-mount laser driver"); }
        }

        public override DeviceViewType DeviceType 
        {
            get { return(DeviceViewType.LaserDriver); }
        }

        public override string DeviceClass 
        {
            get { return(DEVICE_CLASS); }
        }

        public override string DisplayName 
        {
            get { return("LDTC0520"); }
        }

        public override bool HasDisplayChanged 
        {
            get { 
                // Reading clears the flag, so each change is reported to only one caller.
                bool    b                   = this.m_HasDisplayChanged;
                this.m_HasDisplayChanged    = false;
                return(b);
            }
        }

        public override int SystemOrdinal 
        {
            get { return(99); }
        }

        public override bool LockDataDimensions 
        {
            get { 
                return(this.m_LockDataDimensions);
            }
            set { 
                this.m_LockDataDimensions = value;
            }
        }
        #endregion

        //CONSTRUCTION SEQUENCE IMPLEMENTATION
        #region "Allocation Sequence"

        //First method to be called after constructor
        public override bool GetIoRequirements(ref List<LResource> Reqs) 
        {
            // Clears the list first, so the caller gets exactly these four resources in this
            // order.
            Reqs.Clear();
            Reqs.Add(this.m_Setpoint);
            Reqs.Add(this.m_Imon);
            Reqs.Add(this.m_Pmon);
            Reqs.Add(this.m_Enable);
            return(true);
        }	

        //Second method to be called after constructor
        public override void PostAllocInit() 
        {
            // SetUnits dereferences IoNode without a check, so the nodes must already be attached
            // by allocation.
            this.SetUnits(this.m_Setpoint, "V", "A", 0.0, 0.0);
            this.SetUnits(this.m_Imon, "V", "A", 0.0, 0.0);
            this.SetUnits(this.m_Pmon, "V", "µA", 0.0, 0.0);
            this.SetUnits(this.m_Enable, "", "", 0.0, 0.0);
        }

        // Fourth method to be called after constructor; allows getting the control and setting the display format
        public override Control GetControl() 
        {
            // The view gets a fresh default config rather than ConfigActive.
            View = new LaserDiodeControl(this);
            View.ApplyConfig(ConfigFactory());
            return(View);
        }
        #endregion


        //OVERRIDE METHODS IMPLEMENTATION
        #region "Override Methods Implementation"
        //Third method to be called after constructor; StartIO called anytime the interlock state switches from false to true
        public override void StartIO(ref bool Interlock) 
        {        
            // The ref parameter is only read here.
            this.Interlock = Interlock;
            // Both monitors are refreshed before the view reads them.
            TransformImon();
            TransformPmon();
            this.View.UpdateMonitors();
        }

        public override bool ApplyValidatedConfig() 
        {
            // Applies only a config that passed ValidateConfig and clears the flag, so a second
            // call without a new validation returns false.
            if(HasBeenValidated) {
                View.ApplyConfig(ConfigTemp);
                HasBeenValidated    = false;
                return(true);
            }
            return(false);
        }

        public override bool GetConfigDocument(out XmlElement Config) 
        {
            // Serializes ConfigActive, the settings the public interface writes to.
            return(this.CreateXMLFromConfig(out Config, ConfigActive));
        }

        //Called before the control is deleted
        public override void PreCloseControl() 
        {
            base.PreCloseControl();
            // Going through Enable also drives the output low-active before the control is
            // removed.
            Enable = false;
        }

        public override void ResetConfigToDefault() 
        {
            View.ApplyConfig(ConfigFactory());
        }

        public override bool ValidateConfig(XmlNode Data) 
        {
            // Parses into a fresh default config, so fields missing from the XML keep factory
            // values.
            ConfigTemp          = ConfigFactory();
            HasBeenValidated    = ParseXMLToConfig(Data, ConfigTemp);
            return(HasBeenValidated);
        }

        public override bool GetProductImage(out Image Img, ImageTypeEnum ImageType) 
        {
            Img                 = null;
            Assembly    asm     = Assembly.GetExecutingAssembly();
            // Only ImageFull chooses the large resource; any other type gets the small one.
            if(ImageType == ImageTypeEnum.ImageFull) {
                Img             = Image.FromStream(asm.GetManifestResourceStream(IMAGE_LARGE));
            } else {
                Img             = Image.FromStream(asm.GetManifestResourceStream(IMAGE_SMALL));
            }
            return(true);
        }
        #endregion
        
        protected virtual string DEVICE_SCHEMA_RESOURCE 
        {
            get { return("LDTC0520LD_SCHEMA_IMPL"); }
        }

        protected virtual string IMAGE_SMALL 
        {
            get { return "Fenlerio.UsbKit.LDTC0520-USB.png"; }
        }

        protected virtual string IMAGE_LARGE 
        {
            get { return "Fenlerio.UsbKit.LDTC0520-USBlarge.png"; }
        }

        /// <summary>
        /// Laser current ceiling passed to every config from ConfigFactory.
        /// </summary>
        protected virtual double ILD_MAX 
        {
            get { return(0.5); }
        }

        protected virtual double IPD_MAX_LOW 
        {
            get { return(0.001); }
        }

        protected virtual double IPD_MAX_HIGH 
        {
            get { return(0.001); }
        }

        /// <summary>
        /// Full-scale setpoint voltage used by the setpoint output and by the photodiode scaling in
        /// TransformPmon.
        /// </summary>
        protected virtual double VSET_MAX 
        {
            get { return(2.0); }
        }

        /// <summary>
        /// Multiplies the raw current-monitor reading, e.g. 1.2 V gives 0.3.
        /// </summary>
        protected virtual double XFER_IMON 
        {
            get { return(0.25); }
        }

        protected virtual double XFER_VSET 
        {
            get { return(0.25); }
        }

        protected virtual string FORMAT_LASER 
        {
            get { return("N0"); }
        }

        protected virtual string FORMAT_POWER 
        {
            get { return("N0"); }
        }

        /// <summary>
        /// Packs the function, I/O type, physical range and labels into a resource that is not yet
        /// allocated.
        /// </summary>
        protected LResource CreateLogical(IoFunctionEnum fn,  IoTypeEnum ioType, object min, object max, string lbl, string desc) 
        {
            LResource    ioRes          = new LResource();

            ioRes.IoFunction            = fn;
            ioRes.IoType                = ioType;
            ioRes.MinPhysical           = min;
            ioRes.MaxPhysical           = max;
            ioRes.Label                 = lbl;
            ioRes.Description           = desc;
            return(ioRes);
        }

        /// <summary>
        /// The range for both analog channels is 0 to 2, the power monitor's is 0 to 5, and the
        /// enable output's is false to true.
        /// </summary>
        protected void CreateIoFunctions() 
        {
            //  Create LaserCurrSet I/O instance                                                                     
            m_Setpoint          = CreateLogical
                (
                    IoFunctionEnum.LaserSetpoint,
                    IoTypeEnum.IoAnalogOut, 
                    (double) +0.0,
					(double) +2.0,
					"Laser Setpt",
					"Set point value in units of PD or LD feedback depending on feedback mode"
				);
            
            //Create LaserCurrMon I/O instance                                                                    
            m_Imon              = CreateLogical
                (
                    IoFunctionEnum.LaserCurrentMonitor, 
                    IoTypeEnum.IoAnalogInSingleEnded, 
                    (double) +0.0,
					(double) +2.0,
					"Laser IMon",
					"Laser diode actual current in units of amps"
				);
            
            //  Create LaserPwrMon I/O instance                                                                    
            m_Pmon              = CreateLogical(IoFunctionEnum.LaserPowerMonitor, IoTypeEnum.IoAnalogInSingleEnded, 0.0, 5.0, "Laser PMon", "Photodiode power feedback monitor");

            //  Create LaserEnable I/O instance                                                                     
            m_Enable            = CreateLogical(IoFunctionEnum.LaserEnable, IoTypeEnum.IoDigitalOut, false, true, "Laser Enable", "Asserts the state of the laser driver's remote enable input");
            
        }

        /// <summary>
        /// Writes the units and resets both values on the allocated node.
        /// </summary>
        private void SetUnits(LResource ior, string pUnits, string lUnits,  object pVal, object lVal) 
        {
            ior.IoNode.PhysicalUnits    = pUnits;
            ior.IoNode.LogicalUnits     = lUnits;
            ior.IoNode.PhysicalValue    = pVal;
            ior.IoNode.LogicalValue     = lVal;
        }

        /// <summary>
        /// Builds each new config from the virtual limits and formats, so an override here covers
        /// default, validation and reset configs.
        /// </summary>
        protected virtual LDTC_LDConfig ConfigFactory() 
        {
            return(new LDTC_LDConfig(ILD_MAX, IPD_MAX_LOW, IPD_MAX_HIGH, FORMAT_LASER, FORMAT_POWER));
        }

        //---------------------------------------------------------------
        //  Transform and filter routines
        //---------------------------------------------------------------
        private void TransformImon() 
        {
            double    ValueIn     = 0.0;
            double    ValueOut    = 0.0;  
          
            // Does nothing until allocation has attached a node.
            if(m_Imon.IoNode == null) {
                return;
            }            
            ValueIn               = Convert.ToDouble(m_Imon.IoNode.PhysicalValue);
            // The previous logical value (Imon) is blended with the scaled sample; e.g. Imon 0.2
            // with a 1.2 V reading gives (0.2 * 3 + 0.3) / 4 = 0.225.
            ValueOut              = IoFilter(Imon, ValueIn * XFER_IMON);
			// Rounds to three decimals.
			ValueOut              = Math.Round(ValueOut * 1000.0) / 1000.0;
			m_Imon.IoNode.LogicalValue = ValueOut;
        }

        private void TransformPmon() 
        {
            double      ValueIn     = 0.0;                         
			// The full scale follows the active config's range.
			double      PDfsd       = (this.Range == LDTC_LDConfig.PDRangeEnum.RangeHigh ? IPD_MAX_HIGH : IPD_MAX_LOW);
			// With the defaults this is 2.0 / 0.001 = 2000, so a 1.0 V reading maps to 0.0005
			// before filtering.
			double      Xfer        = VSET_MAX / PDfsd;
            double      ValueOut    = 0.0;  
          
            if(m_Pmon.IoNode == null) {
                return;
            }            
            ValueIn                 = Convert.ToDouble(m_Pmon.IoNode.PhysicalValue);
            ValueOut                = IoFilter(Pmon, ValueIn / Xfer);
			// Rounds to six decimals.
			ValueOut                = Math.Round(ValueOut * 1e6) / 1e6;
			m_Pmon.IoNode.LogicalValue = ValueOut;
        }

        /// <summary>
        /// Running average in which the new value has weight 1/Scale; Scale 1 returns NewVal
        /// unchanged.
        /// </summary>
        private double IoFilter(double Current, double NewVal, int Scale) 
        {
            return((Current * (Scale - 1.0) + NewVal) / Scale);        
        }

        private double IoFilter(double Current, double NewVal)
        {
            // Every caller here uses the default weight of 4.
            return IoFilter(Current, NewVal, DEFAULT_FILTER_SCALE);
        }
        
        //XML <==> Config
        #region "LDTC XML"

        private bool ParseXMLToConfig(XmlNode Elt, LDTC_LDConfig Cfg) 
        {
            //Define an enum string value converter for FBMode and PDRange
            Dictionary<string, LDTC_LDConfig.PDRangeEnum>  StrToPDRangeEnum   = new Dictionary<string, LDTC_LDConfig.PDRangeEnum>();
            // Keys are lower-case and must match the XML text exactly.
            StrToPDRangeEnum.Add("high", LDTC_LDConfig.PDRangeEnum.RangeHigh);
            StrToPDRangeEnum.Add("low", LDTC_LDConfig.PDRangeEnum.RangeLow);

            Dictionary<string, LDTC_LDConfig.FBModeEnum>   StrToFBModeEnum    = new Dictionary<string, LDTC_LDConfig.FBModeEnum>();
            StrToFBModeEnum.Add("current", LDTC_LDConfig.FBModeEnum.Current);
            StrToFBModeEnum.Add("power", LDTC_LDConfig.FBModeEnum.Power);

            //Read the values from the XML
            NumberFormatInfo    NFI         = new CultureInfo("en-US", false).NumberFormat;
            // The node is copied into a new document so that the namespace check and schema
            // validation can run on it.
            XmlDocument         Doc         = CreateXmlDocument();

            Doc.AppendChild(Doc.ImportNode(Elt, true));
            // An invalid document returns false before anything is copied into Cfg.
            if(!IsDocumentValid(Doc)) {
                return(false);
            }
            
            double                  Imset   = 0.0;
            double                  Trim    = 0.0;  
            double                  Xfer    = 0.0;  
            LDTC_LDConfig.FBModeEnum     Mode    = LDTC_LDConfig.FBModeEnum.Current;
            // Without a pdrange element the parsed range is RangeHigh, although the factory
            // default is RangeLow.
            LDTC_LDConfig.PDRangeEnum    Range   = LDTC_LDConfig.PDRangeEnum.RangeHigh;

            // Here we search through the entire list of elements
            foreach(XmlNode k in Doc.DocumentElement.ChildNodes) {
				switch(k.Name) {
					case "fbmode":
						Mode                    = StrToFBModeEnum[(string) k.FirstChild.Value];
						break;
						
					case "pdrange":
						Range                   = StrToPDRangeEnum[(string) k.FirstChild.Value];
						break;
						
					case "trimpot":
						// A failed parse leaves the variable at 0, since TryParse writes 0 to its
						// out argument on failure.
						Double.TryParse((string) k.FirstChild.Value, NumberStyles.Any, NFI, out Trim);
						break;

					case "pdxfer":
						Double.TryParse((string) k.FirstChild.Value, NumberStyles.Any, NFI, out Xfer);
						break;
						
					case "setpt":
						Double.TryParse((string) k.FirstChild.Value, NumberStyles.Any, NFI, out Imset);
						break;
						
					case "enable":
						// The boolean fields are written straight into Cfg, and a failed parse
						// leaves them false.
						Boolean.TryParse((string) k.FirstChild.Value, out Cfg.Enabled);
						break;

					case "computepower":
						Boolean.TryParse((string) k.FirstChild.Value, out Cfg.EnablePDConversion);
						break;
                        
					case "ignoretlim":
						Boolean.TryParse((string) k.FirstChild.Value, out Cfg.IgnoreTempLimit);
						break;
				}
            }
			
            // Apply the parsed values to the configuration
            try {
                // A missing or unparsable pdxfer leaves Xfer at 0, which this setter rejects, so
                // the parse fails.
                Cfg.PDTransferFunction  = Xfer;
                // Mode and Range go first because they set MaxSetpoint, which the trimpot and
                // setpoint checks use; Trimpot goes before Setpoint so the setpoint is clamped
                // against it and Differential comes from it.
                Cfg.Mode                = Mode;
                Cfg.Range               = Range;
                Cfg.Trimpot             = Trim;
                Cfg.Setpoint            = Imset;
				
            } catch(Exception e) {
                // Any setter exception is reported to the user and turns into a failed validation.
                String  s = String.Format("The specified configuration file had the following error:\n\n{0}", e.Message);
                MessageBox.Show(View, s, "Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return(false);
            }
			
            return(true);
        }

        private bool CreateXMLFromConfig(out XmlElement Elt, LDTC_LDConfig Cfg) 
        {
            //Define an enum string value converter for FBMode and PDRange
            Dictionary<LDTC_LDConfig.PDRangeEnum, string>  PDRangeEnumToStr   = new Dictionary<LDTC_LDConfig.PDRangeEnum, string>();
            // This is the reverse of the map in ParseXMLToConfig, so written files parse back to
            // the same values.
            PDRangeEnumToStr.Add(LDTC_LDConfig.PDRangeEnum.RangeLow, "low");
            PDRangeEnumToStr.Add(LDTC_LDConfig.PDRangeEnum.RangeHigh, "high");

            Dictionary<LDTC_LDConfig.FBModeEnum, string>   FBModeEnumToStr    = new Dictionary<LDTC_LDConfig.FBModeEnum, string>();
            FBModeEnumToStr.Add(LDTC_LDConfig.FBModeEnum.Current, "current");
            FBModeEnumToStr.Add(LDTC_LDConfig.FBModeEnum.Power, "power");

            //Write the values to the XML
            NumberFormatInfo    NFI   = new CultureInfo("en-US", false).NumberFormat;
            // The root carries DeviceClass as its namespace, which IsDocumentValid requires when
            // the file is read back.
            XmlDocument         Doc   = CreateXmlDocument(DeviceClass);                
            Elt                       = Doc.DocumentElement;

			Doc.DocumentElement.AppendChild(AddXmlNode(Doc, "fbmode", FBModeEnumToStr[Cfg.Mode])); 
			Doc.DocumentElement.AppendChild(AddXmlNode(Doc, "pdrange", PDRangeEnumToStr[Cfg.Range]));
			// The en-US "e" format gives a fixed form that does not depend on culture, e.g. 0.25
			// becomes "2.500000e-001".
			Doc.DocumentElement.AppendChild(AddXmlNode(Doc, "trimpot", Cfg.Trimpot.ToString("e", NFI)));
			Doc.DocumentElement.AppendChild(AddXmlNode(Doc, "pdxfer", Cfg.PDTransferFunction.ToString("e", NFI)));
			
  			Doc.DocumentElement.AppendChild(AddXmlNode(Doc, "setpt", Cfg.Setpoint.ToString("e", NFI))); 
			
            // Booleans are written as "true" or "false".
            Doc.DocumentElement.AppendChild(AddXmlNode(Doc, "enable", Cfg.Enabled.ToString().ToLower()));   
			Doc.DocumentElement.AppendChild(AddXmlNode(Doc, "computepower", Cfg.EnablePDConversion.ToString().ToLower()));            
			Doc.DocumentElement.AppendChild(AddXmlNode(Doc, "ignoretlim", Cfg.IgnoreTempLimit.ToString().ToLower()));
			
            return(true);
        }

        private bool IsDocumentValid(XmlDocument Doc) 
        {
            try {
                // A root in any other namespace is rejected before the schema is loaded.
                if(Doc.DocumentElement.NamespaceURI != DeviceClass) {
                    return(false);
                }
                ResourceManager rm = new ResourceManager("Fenlerio.UsbKit.Properties.Resources", this.GetType().Assembly);
                // The schema text comes from the assembly's string resources, keyed by
                // DEVICE_SCHEMA_RESOURCE.
                Doc.Schemas.Add(XmlSchema.Read(new StringReader(rm.GetString(DEVICE_SCHEMA_RESOURCE)), null));
                // With no handler, any validation error throws, and the catch below turns that
                // into false.
                Doc.Validate(null);                
                return(true);
            } catch {
                return(false);
            }
        }

        #endregion

        //PUBLIC INTERFACE - INVOKED FROM LaserDiodeControl INSTANCE
        #region "Public Interface"
		
        public double Imon
        {
            // Returns 0 when no node is attached, so the view can read it before allocation.
            get { 
                if(m_Imon.IoNode != null) {
                    return Convert.ToDouble(m_Imon.IoNode.LogicalValue); 
                } else {
                    return 0.0;
                }
            }
        }

        public double Pmon
        {
            get { 
                if(m_Pmon.IoNode != null) {
                    return Convert.ToDouble(m_Pmon.IoNode.LogicalValue); 
                } else {
                    return 0.0;
                }
            }
        }

        public double Trimpot
        {
            get { return ConfigActive.Trimpot; }
            set { 
                // Without a node nothing changes, not even the config.
                if(m_Setpoint.IoNode == null) {
                    return;
                }
                ConfigActive.Trimpot             = value;
                // The output voltage scales Differential against the mode's maximum; e.g.
                // Differential 0.15 with maximum 0.5 gives 2.0 * 0.15 / 0.5 = 0.6 V.
                m_Setpoint.IoNode.PhysicalValue  = (VSET_MAX * ConfigActive.Differential) / ConfigActive.MaxSetpoint;
            }
        }

        public double Setpoint
        {
            get { return ConfigActive.Setpoint; }
            set { 
                if(m_Setpoint.IoNode == null) {
                    return;
                }
                // The config's checks run first, so an out-of-range value throws before the node
                // is touched.
                ConfigActive.Setpoint           = value;
                m_Setpoint.IoNode.LogicalValue  = value;
                m_Setpoint.IoNode.PhysicalValue = (VSET_MAX * ConfigActive.Differential) / ConfigActive.MaxSetpoint;
            }
        }

        public string SetpointUnits 
        {
            get { 
                // Display units for the view, chosen by feedback mode.
                if(ConfigActive.Mode == LDTC_LDConfig.FBModeEnum.Current) {
                    return "mA";
                } else {
                    return "µA";
                }
            }
        }
        
        public bool Enable
        {
            get { return ConfigActive.Enabled; }
            set { 
                ConfigActive.Enabled            = value;
                m_Enable.IoNode.LogicalValue    = value;
                // The physical output is the inverse of the logical state, so enabling drives it
                // false.
                m_Enable.IoNode.PhysicalValue   = !value;
            }
        }

        public bool Interlock 
        {
            // Set only by StartIO.
            get { return m_Interlock; }
            private set { m_Interlock = value; }
        }

        public double PDTransferFunction
        {
            get { 
                return ConfigActive.PDTransferFunction; 
            }
            set { 
                ConfigActive.PDTransferFunction = value; 
            }
        }

        public bool IgnoreTempLimit 
        {
            get { return ConfigActive.IgnoreTempLimit; }
            set { ConfigActive.IgnoreTempLimit = value; }
        }

        public bool EnablePDConversion 
        {
            get { 
                return ConfigActive.EnablePDConversion; 
            }
            set { ConfigActive.EnablePDConversion = value; }
        }

        public double PDPower 
        {
            get { 
                // Photodiode current scaled by the configured transfer function.
                return (Pmon * this.PDTransferFunction);
            }
        }

        public LDTC_LDConfig.FBModeEnum Mode 
        {
            get { return(ConfigActive.Mode); }
            // The config rescales trimpot and setpoint, but the analog output is not rewritten
            // until Trimpot or Setpoint is next assigned.
            set { ConfigActive.Mode = value; }
        }

        public LDTC_LDConfig.PDRangeEnum Range 
        {
            get { return(ConfigActive.Range); }
            // Same as Mode: the rescale stays in the config until the next Trimpot or Setpoint
            // write.
            set { ConfigActive.Range = value; }
        }

        public double MaxSetpoint 
        {
            get { return(ConfigActive.MaxSetpoint); }
        }

        #endregion
    }
}
