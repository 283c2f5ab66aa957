using System;
using System.Text;
using System.IO;
using System.Xml;
using System.Xml.Schema;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Globalization;
using System.Resources;

namespace Fenlerio.UsbKit
{
	/// <summary>
	/// <para>Units are in Celcius/Ohm.  Source units are Ohm for SHH and Volt for linear.</para>
	/// </summary>
	public class TempSensor
	{		
		/// <summary>
		/// These name rows and columns of the 3x4 matrix in InvertForSHH; column 0 is always zero
		/// and never read, so Y..Z+1 hold 1, ln(R) and ln(R)^3.
		/// </summary>
		const int X = 0;
		const int Y = 1;
		const int Z = 2;

		/// <summary>
		/// The URL used in the XML namespace used in sensor files
		/// </summary>
		const string SENSOR_SCHEMA_URL = "http://www.soldanor.com/schema/format/temp-sensor-1.1";

		/// <summary>
		/// The name of the resource that can be loaded in order to get the xsd file used to define the sensor xml format
		/// </summary>
		const string SENSOR_SCHEMA_IMPL = "temp-sensor-1.1.xsd";

		/// <summary>
		/// The default extension of temperature sensor profile files saved by the software
		/// </summary>
		const string SENSOR_EXTENSION = ".tsp";

		/// <summary>
		/// A description that can be used in any file description string
		/// </summary>
		const string SENSOR_DESCRIPTION = "Temperature Sensor Profile";

		/// <summary>
		/// The official temp-sensor file format version
		/// </summary>
		const string SENSOR_VERSION = "temp-sensor-1.1";
				
		/// <summary>
		/// The offset used to convert between Kelvin and Celcius
		/// </summary>
		protected const double KELVIN_OFFSET = 273.15;

		/// <summary>
		/// Returns the default sensor folder that contains sensors shipped with the installer
		/// </summary>
		public static string DefaultSensorFolder
		{
			get
			{
				return Path.Combine(System.Environment.GetFolderPath(
					System.Environment.SpecialFolder.CommonDocuments), "Fenlerio", "Sensors");
			}
		}

		/// <summary>
		/// This folder lies under the application install directory, unlike DefaultSensorFolder,
		/// which lies in the shared documents area.
		/// </summary>
		public static string SensorTemplatePath
		{
			get
			{
				return Path.Combine(Application.StartupPath, "sensors");
			}
		}

		/// <summary>
		/// Returns the default extension of temperature sensor profile files
		/// </summary>
		public static string DefaultExtension
		{
			get
			{
				return SENSOR_EXTENSION;
			}
		}

		/// <summary>
		/// Returns a description of the temperature sensor profile file type
		/// </summary>
		public static string FileTypeDescription
		{
			get
			{
				return SENSOR_DESCRIPTION;
			}
		}

		/// <summary>
		/// Gets a standard set of 10uA and 100uA Thermistor definitions to the list
		/// </summary>
		public static List<TempSensor> StandardThermistorList
		{
			get
			{
				List<TempSensor> lst = new List<TempSensor>();

				// The fourth argument is the bias current in amps, so 10e-6 means 10 µA and 100e-6
				// means 100 µA. A device gets separate coefficients for each bias level.
				lst.Add(TempSensor.CreateSensor(1.4633E-03, 2.3911E-04, 9.7795E-08, 10e-6, SensorTypeEnum.Thermistor, "TCS602 10µA", "2.252KΩ @ 25°C thermistor, 10µA bias"));
				lst.Add(TempSensor.CreateSensor(1.4714E-03, 2.3777E-04, 1.0297E-07, 100e-6, SensorTypeEnum.Thermistor, "TCS602 100µA", "2.252KΩ @ 25°C thermistor, 100µA bias"));
				lst.Add(TempSensor.CreateSensor(1.2851E-03, 2.3627E-04, 9.2045E-08, 10e-6, SensorTypeEnum.Thermistor, "TCS605 10µA", "5KΩ @ 25°C thermistor, 10µA bias"));
				lst.Add(TempSensor.CreateSensor(1.2751E-03, 2.3781E-04, 8.6537E-08, 100e-6, SensorTypeEnum.Thermistor, "TCS605 100µA", "5KΩ @ 25°C thermistor, 100µA bias"));
				lst.Add(TempSensor.CreateSensor(1.1235E-03, 2.3500E-04, 8.4538E-08, 10e-6, SensorTypeEnum.Thermistor, "TCS610 10µA", "10KΩ @ 25°C thermistor, 10µA bias"));
				lst.Add(TempSensor.CreateSensor(1.1279E-03, 2.3429E-04, 8.7298E-08, 100e-6, SensorTypeEnum.Thermistor, "TCS610 100µA", "10KΩ @ 25°C thermistor, 100µA bias"));
				lst.Add(TempSensor.CreateSensor(9.7142E-04, 2.3268E-04, 8.0591E-08, 10e-6, SensorTypeEnum.Thermistor, "TCS620 10µA", "10KΩ @ 25°C thermistor, 10µA bias"));
				lst.Add(TempSensor.CreateSensor(9.6542E-04, 2.3356E-04, 7.7781E-08, 100e-6, SensorTypeEnum.Thermistor, "TCS620 100µA", "10KΩ @ 25°C thermistor, 100µA bias"));
				lst.Add(TempSensor.CreateSensor(9.5346E-04, 2.1233E-04, 8.1509E-08, 10e-6, SensorTypeEnum.Thermistor, "TCS650 10µA", "50KΩ @ 25°C thermistor, 10µA bias"));
				lst.Add(TempSensor.CreateSensor(9.6911E-04, 2.1014E-04, 8.8019E-08, 100e-6, SensorTypeEnum.Thermistor, "TCS650 100µA", "50KΩ @ 25°C thermistor, 100µA bias"));
				lst.Add(TempSensor.CreateSensor(8.2458E-04, 2.0913E-04, 7.9780E-08, 10e-6, SensorTypeEnum.Thermistor, "TCS651 10µA", "100KΩ @ 25°C thermistor, 10µA bias"));
				lst.Add(TempSensor.CreateSensor(8.47031E-04, 2.0561E-04, 9.2670E-08, 100e-6, SensorTypeEnum.Thermistor, "TCS651 100µA", "100KΩ @ 25°C thermistor, 100µA bias"));

				return lst;
			}
		}

		/// <summary>
		/// Gets/Sets the SHH A coefficient for the sensor
		/// </summary>
		public double ShhA;

		/// <summary>
		/// Gets/Sets the SHH B coefficient for the sensor
		/// </summary>
		public double ShhB;

		/// <summary>
		/// Gets/Sets the SHH C coefficient for the sensor
		/// </summary>
		public double ShhC;

		/// <summary>
		/// Gets/Sets the temp/resistance pairs for a thermistor with respect to the current bias level
		/// </summary>
		public RTPair[] Pairs;

		/// <summary>
		/// The slope used in conversions for a linear sensor
		/// </summary>
		public double Slope;

		/// <summary>
		/// The offset used in conversions for a linear sensor
		/// </summary>
		public double Offset;

		/// <summary>
		/// Gets/Sets the bias current that RTD and thermistors are measured with
		/// </summary>
		public double Bias;

		/// <summary>
		/// Returns true if the sensor definition describes an NTC type sensor
		/// </summary>
		public bool IsSensorNTC
		{
			get
			{
				// A thermistor always counts as NTC here and an RTD never does; a linear sensor
				// counts as NTC only when its slope is negative.
				if (this.SensorType == SensorTypeEnum.RTD)
					return false;
				if (this.SensorType == SensorTypeEnum.Thermistor)
					return true;
				if (this.SensorType == SensorTypeEnum.Linear && this.Slope < 0)
					return true;

				return false;
			}
		}

		/// <summary>
		/// Gets/Sets the type of sensor
		/// </summary>
		public SensorTypeEnum SensorType;

		/// <summary>
		/// Description of the sensor
		/// </summary>
		public string Description;

		/// <summary>
		/// Version string for the sensor
		/// </summary>
		public string Version;

		/// <summary>
		/// Gets/Sets a name for the sensor used for identifying the curve in menus where there is not enough room to use the description
		/// </summary>
		public string Name;

		private string m_sPathLoadedFrom;
		
		/// <summary>
		/// Gets/Sets a string value representing the folder that the sensor was loaded from
		/// </summary>
		public string PathLoadedFrom
		{
			get { return this.m_sPathLoadedFrom; }
			private set { this.m_sPathLoadedFrom = value;}
		}

		/// <summary>
		/// The language of choice for converting between CultureInfos
		/// </summary>
		protected CultureInfo Language = new CultureInfo("en-us");

		public TempSensor()
		{
			this.SensorType = SensorTypeEnum.None;
			// There are always exactly three pairs, because InvertForSHH and IsThermistorValid
			// index 0..2 without checking the length.
			this.Pairs = new RTPair[] { new RTPair(), new RTPair(), new RTPair() };
		}

		/// <summary>
		/// <para>Creates the sensor definition to support the translation for Thermistors at a given bias point.</para>
		/// <para>The method of translation is from Steinhart-Hart.</para>
		/// </summary>
		/// <param name="a">Steinhart's A coefficient</param>
		/// <param name="b">Steinhart's B coefficient</param>
		/// <param name="c">Steinhart's C coefficient</param>
		/// <param name="ibias">The current bias level for this set of coefficients</param>
		/// <param name="t">The desired sensor type</param>
		/// <param name="name">Unrequired product specific name information</param>
		/// <param name="desc">A description of the sensor definition</param>
		/// <returns>A TempSensor object referencing a valid sensor</returns>
		public static TempSensor CreateSensor(double a, double b, double c, double ibias, SensorTypeEnum t, string name, string desc)
		{
			TempSensor ts = new TempSensor();

			ts.SensorType = t;
			ts.ShhA = a;
			ts.ShhB = b;
			ts.ShhC = c;
			ts.Bias = ibias;
			ts.Name = name;
			ts.Description = desc;

			return ts;
		}

		/// <summary>
		/// <para>Creates the sensor definition to support the translation for RTDs.  At a given bias point</para>
		/// </summary>
		/// <param name="r0c">RTD resistance value at 0° Celcius ohms</param>
		/// <param name="beta1">The B1 RTD coefficient defining the slope of resistance vs temperature curve</param>
		/// <param name="beta2">The B2 RTD coefficient defining the curvature of the resistance vs temperature curve</param>
		/// <param name="ibias">The current at which the rtd resistance is measured at</param>
		/// <param name="name">Unrequired product specific name information</param>
		/// <param name="desc">Description of the sensor</param>
		/// <returns></returns>
		public static TempSensor CreateSensor(double r0c, double beta1, double beta2, double ibias, string name, string desc)
		{
			TempSensor ts = new TempSensor();

			ts.SensorType = SensorTypeEnum.RTD;
			ts.ShhA = r0c;
			ts.ShhB = beta1;
			ts.ShhC = beta2;
			ts.Name = name;
			ts.Bias = ibias;
			ts.Description = desc;

			return ts;
		}

		/// <summary>
		/// <para>Creates the sensor definition to support the translation for Thermistors at a given bias point.</para>
		/// <para>The method of translation is from Steinhart-Hart.</para>
		/// </summary>		
		/// <param name="prs">Resistance/Temperature Pairs from the device curve measured at the bias level used by the loop</param>
		/// <param name="ibias">The bias level used for measurements</param>
		/// <param name="name">Unrequired product specific name information</param>
		/// <param name="desc">A description of the sensor definition</param>
		/// <returns>A TempSensor object referencing a valid sensor</returns>
		public static TempSensor CreateSensor(RTPair[] prs, double ibias, string name, string desc)
		{
			TempSensor ts = new TempSensor();

			// The length is checked before any index is used; a null array throws
			// NullReferenceException instead.
			if (prs.Length != 3)
				throw new Exception(string.Format("Invalid number of temperature/resistance pairs specified ({0}).  Exactly 3 pairs must be specified.",
					prs.Length));

			ts.SensorType = SensorTypeEnum.Thermistor;
			// The caller's array is stored, not copied, so later edits to it change this sensor.
			ts.Pairs = prs;
			ts.Name = name;
			ts.Description = desc;

			// Fitting with the three-pair Steinhart-Hart solve overwrites ShhA..ShhC; Bias is set
			// only after the fit succeeds.
			if (!ts.InvertForSHH())
				throw new Exception("Unable to perform matrix inversion for SHH coefficients using the specified temperature pairs.");
			ts.Bias = ibias;

			return ts;
		}

		/// <summary>
		/// Creates a linearized sensor curve definition.
		/// </summary>
		/// <param name="m">Slope of the line</param>
		/// <param name="b">Y-intercept of the line</param>
		/// <param name="name">Optional product specific information</param>
		/// <param name="desc">Optional description of the sensor</param>
		/// <returns>A TempSensor object referencing the defined linearized sensor</returns>
		public static TempSensor CreateSensor(double m, double b, string name, string desc)
		{
			TempSensor ts = new TempSensor();

			ts.SensorType = SensorTypeEnum.Linear;
			ts.Slope = m;
			ts.Offset = b;
			ts.Name = name;
			ts.Description = desc;

			return ts;
		}

		/// <summary>
		/// Converts a value in the sensor's source units to temperature
		/// </summary>
		/// <param name="src">An input resistance for thermistors or voltage for linear sensors</param>
		/// <returns>The temperature value corresponding</returns>
		public double SourceUnitsToTemp(double src)
		{
			switch (this.SensorType)
			{
				case SensorTypeEnum.Thermistor:
					return this.SHHResToTemp(src / this.Bias);
				case SensorTypeEnum.Linear:
					return this.LinearVoltToTemp(src);
				case SensorTypeEnum.RTD:
					return this.RtdResToTemp(src / this.Bias);
				default:
					throw new Exception("Invalid sensor type specified.");
			}
		}

		/// <summary>
		/// Converts temperature in Celcius to its corresponding Resistance/Voltage equivalent for the device
		/// </summary>
		/// <param name="temp">Temperature in Celcius</param>
		/// <returns>Value corresponding to the temperature in the sensor's source units</returns>
		public double TempToSourceUnits(double temp)
		{
			switch (this.SensorType)
			{
				case SensorTypeEnum.Thermistor:
					// The resistance is turned back into a voltage at the bias current: ohms times
					// amps.
					return this.SHHTempToRes(temp) * this.Bias;
				case SensorTypeEnum.Linear:
					return this.LinearTempToVolt(temp);
				case SensorTypeEnum.RTD:
					return this.RtdTempToRes(temp) * this.Bias;
				default:
					throw new Exception("Invalid sensor type specified.");
			}
		}

		/// <summary>
		/// Converts a temperature in degrees Fahrenheit to Celcius
		/// </summary>
		/// <param name="Fahrenheit">The temperature in Fahrenheit</param>
		/// <returns>The temperature in Celcius</returns>
		public static double FahrenheitToCelcius(double Fahrenheit)
		{
			return (Fahrenheit - 32.0) * (5.0 / 9.0);
		}

		/// <summary>
		/// Converts a temperature in degree Celcius to Fahrenheit
		/// </summary>
		/// <param name="Celcius">The temperature in degrees Celcius</param>
		/// <returns></returns>
		public static double CelciusToFahrenHeit(double Celcius)
		{
			return Celcius * 9.0 / 5.0 + 32.0;			
		}

		/// <summary>
		/// Calculates the internal temperature value based on the current resistance Rth
		/// </summary>
		/// <param name="Rth">Thermistor Resistance</param>
		/// <returns>The calculated temperature</returns>
		public double SHHResToTemp(double Rth)
		{
			// This is the Steinhart-Hart form 1/T = A + B·ln R + C·(ln R)^3 with T in kelvin. If R
			// ≤ 0, the log is NaN or -infinity.
			double arg = Math.Log(Rth);
			double tmp = this.ShhA + this.ShhB * arg + this.ShhC * Math.Pow(arg, 3);
            
			return (1 / tmp) - KELVIN_OFFSET;
		}

		/// <summary>
		/// Calculates the resistance of a thermistor at a given temperature
		/// </summary>
		/// <param name="TempCelcius">Temperature in Celcius</param>
		/// <returns>The thermistor resistance at the specified temperature</returns>
		public double SHHTempToRes(double TempCelcius)
		{
			double Th1 = TempCelcius + KELVIN_OFFSET;	// 'Add this value to convert to Kelvin for the calculation to work
			// This is a closed-form cube-root inverse of Steinhart-Hart. A zero ShhC divides by
			// zero and yields infinity or NaN rather than throwing.
			double M = (this.ShhA - (1 / Th1)) / (2 * this.ShhC);
			double N = Math.Pow(this.ShhB / this.ShhC, 3) / 27;
			double F = Math.Sqrt((M*M) + N);
			// Math.Pow returns NaN for a negative base with exponent 1/3, so this relies on F ≥
			// |M|, which holds when B/C > 0.
			double R = Math.Exp(Math.Pow((F - M), (1.0/3.0)) - Math.Pow(F + M, (1.0 / 3.0)));

			return R;
		}

		/// <summary>
		/// Converts a volt value of a linear sensor to temperature
		/// </summary>
		/// <param name="Vth">Voltage correspoinding to the unit temperature</param>
		/// <returns>The temperature value for the specified voltage</returns>
		public double LinearVoltToTemp(double Vth)
		{
			// Slope and Offset relate volts to kelvin, not Celsius: V = (T°C + 273.15)·Slope +
			// Offset.
			double kel = (Vth - this.Offset) / this.Slope;
			
			return kel - KELVIN_OFFSET;
		}

		/// <summary>
		/// Converts a temperature to its corresponding voltage value for a linear sensor
		/// </summary>
		/// <param name="Deg">Temperature in Celcius</param>
		/// <returns>The corresponding voltage output from the temperature controller for the specified temperature</returns>
		public double LinearTempToVolt(double Deg)
		{
			return (Deg + KELVIN_OFFSET) * this.Slope + this.Offset;
		}

		/// <summary>
		/// Using an rtd sensor definition this function calculates a resistance
		/// based upon a given temperature value
		/// </summary>
		/// <param name="Deg">The temperature value used for the resistance calulation</param>
		/// <returns>The resistance corresponding to the given temperature</returns>
		public double RtdTempToRes(double Deg)
		{
			// This is the Callendar-Van Dusen form without the cubic term: R = R0·(1 + β1·T +
			// β2·T²), with T in °C.
			return (this.ShhA * (1 + (this.ShhB*Deg) + (this.ShhC*Deg*Deg)));
		}

		/// <summary>
		/// Using an rtd sensor definition this function calculates a temperature
		/// based upon a given resistance value
		/// </summary>
		/// <param name="Res">The resistance value used for the temperature calulation</param>
		/// <returns>The temperature corresponding to the given resistance</returns>
		public double RtdResToTemp(double Res)
		{
			double dblC = this.ShhC;
			double dblB = this.ShhB;
			double tmp = Res / this.ShhA - 1;
			// This takes the positive root of β2·T² + β1·T + (1 − R/R0) = 0. A zero ShhC divides
			// by zero, and a negative radicand gives NaN.
			double Deg = (Math.Sqrt(4 * dblC * tmp + dblB * dblB) - dblB) / (2 * dblC);

			return Deg;
		}

		/// <summary>
		/// Computes the SHH coefficients A through C from the three temperature/resistance pairs
		/// </summary>
		/// <returns>True if the matrix inversion succeeded, otherwise false</returns>
		public bool InvertForSHH()
		{
			// The fit solves three linear equations by Cramer's rule: 1/Tk = A + B·ln R + C·(ln
			// R)^3, for k = 0..2.
			double A, B, C, Det, LogR0, LogR1, LogR2, Recip0, Recip1, Recip2;
			double[,] M;

			try
			{
				// Compute log values
				LogR0 = Math.Log( this.Pairs[0].Resistance );
				LogR1 = Math.Log( this.Pairs[1].Resistance );
				LogR2 = Math.Log( this.Pairs[2].Resistance );

				// set up the matrix for inversion
				/*
					[a]   [1 | ln(r0)   ln(r0)^3]
					[1/b] [1 | ln(r1)   ln(r1)^3]
					[1/c] [1 | ln(r2)   ln(r2)^3]				 
				 */
				M = new double[,] { { 0, 1, LogR0, Math.Pow(LogR0, 3) },
                                    { 0, 1, LogR1, Math.Pow(LogR1, 3) },
                                    { 0, 1, LogR2, Math.Pow(LogR2, 3) } };

				// Compute the reciprocals of Temperature
				Recip0 = 1 / ( this.Pairs[0].Temperature + KELVIN_OFFSET );
				Recip1 = 1 / ( this.Pairs[1].Temperature + KELVIN_OFFSET );
				Recip2 = 1 / ( this.Pairs[2].Temperature + KELVIN_OFFSET );

				// Compute the determinant of A
				Det = ( ( M[X,Y] * M[Y,Z] * M[Z,1+Z] ) +
						( M[X,Z] * M[Y,1+Z] * M[Z,Y] ) +
						( M[X,1+Z] * M[Y,Y] * M[Z,Z] ) -
						( M[X,1+Z] * M[Y,Z] * M[Z,Y] ) -
						( M[X,Z] * M[Y,Y] * M[Z,1+Z] ) -
						( M[X,Y] * M[Y,1+Z] * M[Z,Z] ) );

				// Compute the determinants of A-1
				A = ( ( Recip0 * M[Y,Z] * M[Z,1+Z] ) +
						( M[X,Z] * M[Y,1+Z] * Recip2 ) +
						( M[X,1+Z] * Recip1 * M[Z,Z] ) -
						( M[X,1+Z] * M[Y,Z] * Recip2 ) -
						( M[X,Z] * Recip1 * M[Z,1+Z] ) -
						( Recip0 * M[Y,1+Z] * M[Z,Z] ) );

				B = ( ( M[X,Y] * Recip1 * M[Z,1+Z] ) +
						( Recip0 * M[Y,1+Z] * M[Z,Y] ) +
						( M[X,1+Z] * M[Y,Y] * Recip2 ) -
						( M[X,1+Z] * Recip1 * M[Z,Y] ) -
						( Recip0 * M[Y,Y] * M[Z,1+Z] ) -
						( M[X,Y] * M[Y,1+Z] * Recip2 ) );

				C = ( ( M[X,Y] * M[Y,Z] * Recip2 ) +
						( M[X,Z] * Recip1 * M[Z,Y] ) +
						( Recip0 * M[Y,Y] * M[Z,Z] ) -
						( Recip0 * M[Y,Z] * M[Z,Y] ) -
						( M[X,Z] * M[Y,Y] * Recip2 ) -
						( M[X,Y] * Recip1 * M[Z,Z] ) );

				// Divide cofactors by the determinant to obtain a, b, c
				if (Det == 0 )
					return false;

				this.ShhA = A / Det;
				this.ShhB = B / Det;
				this.ShhC = C / Det;

				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Computes the slope and offset of a linear sensor from the first two pairs
		/// </summary>
		/// <returns>True if a valid slope and offset could be computed, otherwise false</returns>
		public bool InvertForLinear()
		{
			try
			{				
				// The first two pairs are used, with the "Resistance" field holding the sensor's
				// source value (volts).
				double r0 = this.Pairs[0].Resistance;
				double t0 = this.Pairs[0].Temperature;
				double r1 = this.Pairs[1].Resistance;
				double t1 = this.Pairs[1].Temperature;

				if (r0 == r1 || t0 == t1)
					return false;
  
				this.Slope = (r1 - r0) / (t1 - t0);
				// Offset is cleared first so that LinearTempToVolt(t0) gives the volts with
				// no offset. The residual below then becomes the offset.
				this.Offset = 0;

				double v = this.LinearTempToVolt(t0);
				// Both are volts: the offset makes the first pair's temperature give its volts.
				this.Offset = r0 - v;

				return true;
			}
			catch
			{ }

			return false;
		}

		public DialogResult ShowEditor(IWin32Window hwndParent)
		{
			SensorEditor se = new SensorEditor();
			// The editor gets this same instance, so any edits made in the dialog apply directly
			// to this sensor.
			se.SensorData = this;

			return se.ShowDialog(hwndParent);
		}
		
		/// <summary>
		/// <para>Validates that the device conversion comes back to within reasonable accuracy for 
		/// temperature/resistance conversions</para>
		/// </summary>
		/// <returns>True if the device conversions are within 5% of the center temp (25 C)</returns>
		public bool IsSensorValid()
		{
			// A sensor of type None fails this switch and stays false.
			bool res = false;

			// first we validate by sensor type
			switch (this.SensorType)
			{
				case SensorTypeEnum.Thermistor:
					res = IsThermistorValid();
					break;
				case SensorTypeEnum.Linear:
					res = IsLinearValid();
					break;
				case SensorTypeEnum.RTD:
					res = IsRtdValid();
					break;
			}

			// valid to this point, this should actually be a valid check of the coefficients and pairs provided by
			// the sensor definition - but now let's do a round trip conversion for 25 degrees C and see if
			// we stay 'close enough'.  If we don't then the sensor definition is bad.
			if (res)
			{
				try
				{
					double tmpPoint = 25;
					double intConv = this.TempToSourceUnits(tmpPoint);
					double tmpConv = this.SourceUnitsToTemp(intConv);

					// This takes the ratio of the smaller to the larger of 25 °C and the
					// round-tripped value. For example, 24 °C gives 1 − 24/25 = 0.04, which
					// passes. NaN compares false, so it fails.
					double pctErr = 1.0 - (System.Math.Min(tmpPoint, tmpConv) / System.Math.Max(tmpPoint, tmpConv));
					res = pctErr <= .05;
				}
				catch
				{
					res = false;
				}
			}

			return res;
		}

		/// <summary>
		/// Validates that the values defined in this class will describe a valid thermistor
		/// </summary>
		/// <returns>True if the coefficients will describe a valid thermistor, otherwise false</returns>
		protected bool IsThermistorValid()
		{
			bool b1, b2, b3, b4, b5, res;
			// Bias must be positive. After that, either all coefficients must be positive, or the
			// pair slopes must share a sign (the b2 || b1 term is already covered by b1).
			b1 = b2 = b3 = b4 = b5 = res = true;
			
			// 1. Check the bias level of the conversions (cannot be < 0);
			b4 = (0 < this.Bias);

			// 2. Check the values of A,B,C for < 0
			b1 = (0 < this.ShhA) && (0 < this.ShhB) && (0 < this.ShhC);
			
			//========================================================================
			// see if the progressive ordering of the resistance values doesn't align with
			// with the progressive ordering of the temperatures
			SortedDictionary<double, double> dict = new SortedDictionary<double, double>();
			double[] temps = new double[3];
			double[] res_pts = new double[3];
			double slpA = 0;
			double slpB = 0;

			// Two pairs with the same temperature don't describe a thermistor.
			if (this.Pairs[0].Temperature == this.Pairs[1].Temperature || this.Pairs[1].Temperature == this.Pairs[2].Temperature || this.Pairs[0].Temperature == this.Pairs[2].Temperature)
				return false;
			dict.Add(this.Pairs[0].Temperature, this.Pairs[0].Resistance);
			dict.Add(this.Pairs[1].Temperature, this.Pairs[1].Resistance);
			dict.Add(this.Pairs[2].Temperature, this.Pairs[2].Resistance);

			// This should automagically be sorted by temperature	
			dict.Keys.CopyTo(temps, 0);
			dict.Values.CopyTo(res_pts, 0);

			// These are the slopes of resistance against temperature between neighbouring sorted
			// points.
			slpA = (res_pts[1] - res_pts[0]) / (temps[1] - temps[0]);
			slpB = (res_pts[2] - res_pts[1]) / (temps[2] - temps[1]);

			// 3. Check the slopes for validity
			// Assert that they will not be divide by 0 and that the slope is in the same direction
			b2 = (0 != slpA) && (0 != slpB);
			b3 = (Math.Sign(slpA) == Math.Sign(slpB));

			b5 = b3 && (b2 || b1);

			// Combine the bias, coefficient and slope checks
			res = ((b4) && ((b1) || (b5)));

			return res;
		}

		protected bool IsRtdValid()
		{
			return ((0 != this.ShhA) && (0 != this.ShhB) && (0 != this.ShhC) && (0 < this.Bias));
		}

		protected bool IsLinearValid()
		{
			return (0 != this.Slope);
		}

		public bool LoadFile(string FilePath)
		{
			bool res = false;
			XmlDocument doc = new XmlDocument();
			XmlSchema xSchema;
			XmlNode xnHead = null;
			XmlNode xnCal = null;
			ResourceManager rm;

			// Clearing the resolver stops the document from resolving external entities or DTDs
			// while loading.
			doc.XmlResolver = null;
						
			try
			{
				rm = new ResourceManager("Fenlerio.UsbKit.Properties.Resources", typeof(TempSensor).Assembly);
				
				// The schema text comes from the assembly resource named by the string literal
				// "SENSOR_SCHEMA_IMPL", not from the constant of the same name.
				xSchema = XmlSchema.Read(new StringReader(rm.GetString("SENSOR_SCHEMA_IMPL")), null);
				
				// open the temp sensor file defined at the path, now
				doc.Load(FilePath);
				doc.Schemas.Add(xSchema);

				// Check that the namespace is the same
				if (doc.DocumentElement.NamespaceURI != TempSensor.SENSOR_SCHEMA_URL)
					return false;
				
				// With a null handler, schema errors throw XmlSchemaValidationException, which
				// derives from XmlSchemaException and is reported as a corrupt schema below.
				doc.Validate(null);

				// extract our child nodes from the root
				foreach (XmlNode tmp in doc.DocumentElement.ChildNodes)
				{
					switch (tmp.Name)
					{
						case "head":
							xnHead = tmp;
							break;

						case "cal":
							xnCal = tmp;
							break;
					}
				}

				// Now we should be able to parse the header block
				if (!this.ParseHead(xnHead))
					return false;

				// the calibration information
				if (!this.ParseCal(xnCal))
					return false;

				switch (this.SensorType)
				{
					case SensorTypeEnum.Linear:
						if (0 == this.Slope)
							return false;
						break;

					case SensorTypeEnum.Thermistor:
						// A thermistor gets only a bias check here; its coefficients were already
						// fitted and checked in ParseThermistor.
						if (0 >= this.Bias)
							return false;
						break;

					case SensorTypeEnum.RTD:
						if ((0 == this.ShhA) || (0 == this.ShhB) || (0 == this.ShhC))
							return false;
						if (0 >= this.Bias)
							return false;
						break;
					default:
						return false;
				}

				// This is set only after every check has passed. On failure, the fields parsed so
				// far stay on this instance.
				this.PathLoadedFrom = FilePath;

				res = true;
			}

			catch (XmlSchemaException)
			{
				string sTitle = "File Format Error";
				string sMessage = "The schema document for the temperature sensor file format was found to be corrupt.  Please contact " +
					"Northwind Instruments for further assistance.";
				MessageBox.Show(sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			catch (XmlException)
			{
				// A file that is not well-formed XML is not a sensor file, and false is returned.
			}

			catch (Exception fileError) when (fileError is IOException || fileError is UnauthorizedAccessException)
			{
				string sTitle = "File Access Error";
				string sMessage = string.Format("The file '{0}' could not be opened.  Please verify that the file exists and that you " +
					"have permission to access the file.  If the problem continues please contact Northwind Instruments for further " +
					"assistance.", FilePath);
				MessageBox.Show(sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			return res;
		}

		/// <summary>
		/// Parses out the contents of the 'head' element of a temp-sensor file
		/// </summary>
		/// <param name="Head">The document node containing the 'head' child nodes</param>
		/// <returns>True if the head parsed successfully, otherwise false</returns>
		protected bool ParseHead(XmlNode Head)
		{
			bool res = false;

			try
			{
				foreach (XmlNode nd in Head.ChildNodes)
				{					
					switch (nd.Name)
					{
						case "version":
							// FirstChild is null for an empty element, so the exception is caught
							// and the method returns false.
							this.Version = nd.FirstChild.Value;
							if (this.Version != SENSOR_VERSION)
								return false;
							break;

						case "name":
							this.Name = nd.FirstChild.Value.Trim();
							if (0 == this.Name.Length)
								return false;
							break;

						case "description":
							this.Description = nd.InnerText.Trim();
							break;

						// Any element other than version, name or description rejects the whole
						// file.
						default:
							return false;
					}
				} // foreach (Head contents as nodes)

				res = true;
			}
			catch
			{ }

			return res;
		}

		/// <summary>
		/// Parses out the contents of the 'cal' element of a temp-sensor file
		/// </summary>
		/// <param name="Cal">The document node containing the 'cal' child node</param>
		/// <returns>True if the a valid calibration was found, otherwise false</returns>
		/// <remarks>Calls the appropriate sub parsing function for the type of sensor descripted within</remarks>
		protected bool ParseCal(XmlNode Cal)
		{
			XmlNode body = null;

			try
			{
				// Only the first child of cal is read, so a leading comment or whitespace node
				// falls to default and fails.
				body = Cal.FirstChild;

				switch (body.Name)
				{
					case "thermistor":
						return this.ParseThermistor(body);
						
					case "rtd":
						return this.ParseRtd(body);
						
					case "linear":
						return this.ParseLinear(body);
						
					default: 
						return false;
				} // switch( kind of temp-sensor )
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Parses out the constants necessary to convert values from a linear sensor
		/// </summary>
		/// <param name="Body">The XML document element containg body of the 'linear' element</param>
		/// <returns>True if the linear sensor if valid, otherwise false</returns>
		protected bool ParseLinear(XmlNode Body)
		{
			bool res = false;

			try
			{
				foreach (XmlNode nd in Body.ChildNodes)
				{
					switch (nd.Name)
					{
						case "slope":
							if (!this.CvtXmlStrToNum(nd, out this.Slope))
								return false;
							break;

						case "offset":
							if (!this.CvtXmlStrToNum(nd, out this.Offset))
								return false;
							break;

						// Unknown elements are skipped for linear, unlike head and thermistor,
						// which reject them.
						default:
							// unknown element in the definition of the linear curve - skip it
							break;
					}
				} // foreach( linear child node as nd)

				this.SensorType = SensorTypeEnum.Linear;
				res = true;
			}
			catch
			{ }

			return res;
		}

		/// <summary>
		/// Parses out the constants necessary to convert values from an RTD sensor
		/// </summary>
		/// <param name="Body">The XML document node containing the children of the RTD definition nodes</param>
		/// <returns>True if the document was a 'valid' definition, otherwise false</returns>
		protected bool ParseRtd(XmlNode Body)
		{
			bool res = false;

			try
			{
				foreach (XmlNode nd in Body.ChildNodes)
				{
					switch (nd.Name)
					{
						case "r0c":
							if (!this.CvtXmlStrToNum(nd, out this.ShhA))
								return false;
							break;

						case "beta1":
							if (!this.CvtXmlStrToNum(nd, out this.ShhB))
								return false;
							break;

						case "beta2":
							if (!this.CvtXmlStrToNum(nd, out this.ShhC))
								return false;
							break;

						case "bias":
							// A missing element keeps the field's earlier value. LoadFile then
							// rejects zero coefficients or a nonpositive bias.
							if (!this.CvtXmlStrToNum(nd, out this.Bias))
								return false;
							break;
					}
				} // foreach (rtd child as nd)

				this.SensorType = SensorTypeEnum.RTD;
				res = true;
			}
			catch
			{ }

			return res;
		}

		/// <summary>
		/// Parses out the constants necessary to convert values from a thermistor sensor
		/// </summary>
		/// <param name="Body">The XML document node containing the children of the Thermistor definition nodes</param>
		/// <returns>True if the document was a 'valid' definition, otherwise false</returns>
		protected bool ParseThermistor(XmlNode Body)
		{
			bool res = false;

			try
			{
				foreach (XmlNode nd in Body.ChildNodes)
				{
					switch (nd.Name)
					{
						case "bias":
							if (!this.CvtXmlStrToNum(nd, out this.Bias))
								return false;
							break;

						case "pairs":							
							// The result of ParsePairs is overwritten by the fit below, so a
							// failed pair parse counts only if it stops the fit.
							res = this.ParsePairs(nd);
							break;

						default:
							return false;
					}
				} // foreach (thermistor child as nd)

				this.SensorType = SensorTypeEnum.Thermistor;
				res = this.InvertForSHH();
			}
			catch
			{ }

			return res;
		}

		/// <summary>
		/// Parses out the resistance/temperature pairs that are definitive of a given thermistor
		/// </summary>
		/// <param name="Data">The xml document element containing the list of pair definitions</param>
		/// <returns>True if the parse worked successfully</returns>
		protected bool ParsePairs(XmlNode Data)
		{
			int i = 0;	// keeps track of the array index

			try
			{
				foreach (XmlNode nd in Data)
				{
					// A fourth pair node indexes past the array and throws, so the method returns
					// false. Whitespace or comment nodes also use up slots.
					RTPair rtp = this.Pairs[i++];

					foreach (XmlNode tmp in nd.ChildNodes)
					{
						switch (tmp.Name)
						{
							case "temperature":
								if (!this.CvtXmlStrToNum(tmp, out rtp.Temperature))
									return false;
								break;
							case "resistance":
								if (!this.CvtXmlStrToNum(tmp, out rtp.Resistance))
									return false;
								break;
						}
					} // foreach( pair child node as tmp )
				} // foreach( pairs child node as nd )

				return true;
			}
			catch
			{ 
				return false;
			}
		}

		/// <summary>
		/// The en-us culture keeps '.' as the decimal separator whatever the machine locale,
		/// matching SaveFile. An empty element has a null FirstChild and gives false.
		/// </summary>
		protected bool CvtXmlStrToNum(XmlNode Src, out double Output)
		{
			bool res = false;
			string str = Src.InnerText;
			Output = 0;

			try
			{
				Output = Convert.ToDouble(Src.FirstChild.Value, this.Language);
				res = true;
			}
			catch
			{ }

			return res;
		}
		
		public bool SaveFile(string OutPath)
		{
			XmlDocument doc = new XmlDocument();
			XmlDeclaration xDec;
			XmlElement xRoot;

			// create the xml declaration
			xDec = doc.CreateXmlDeclaration("1.0", "utf-8", "yes");
			// and the root element
			xRoot = doc.CreateElement("sensor", TempSensor.SENSOR_SCHEMA_URL);
			// The root and every child element are created in the declared namespace, which the
			// xmlns attribute names.
			xRoot.Attributes.Append(doc.CreateAttribute("xmlns")).Value = TempSensor.SENSOR_SCHEMA_URL;

			doc.AppendChild(xDec);
			doc.AppendChild(xRoot);

			if (!this.SaveHead(ref doc))
				return false;

			switch (this.SensorType)
			{
				case SensorTypeEnum.Linear:
					if (!this.SaveLinear(ref doc))
						return false;
					break;
				case SensorTypeEnum.RTD:
					if (!this.SaveRtd(ref doc))
						return false;
					break;
				case SensorTypeEnum.Thermistor:
					// Unlike the other cases, this overload takes the document by value; it is a
					// reference type, so the appended nodes still land in it.
					if (!this.SaveThermistor(doc))
						return false;
					break;
				case SensorTypeEnum.None:
					return false;
			}

			try
			{
				doc.Save(OutPath);
				// This is updated only after a successful write.
				this.PathLoadedFrom = OutPath;

				return true;
			}
			catch
			{ }

			return false;
		}

		protected void AddNode(ref XmlDocument Doc, ref XmlElement Parent, string FldName, string Content)
		{
			XmlElement x;

			x = Doc.CreateElement(FldName, TempSensor.SENSOR_SCHEMA_URL);
			x.AppendChild(Doc.CreateTextNode(Content));

			Parent.AppendChild(x);
		}

		protected bool SaveHead(ref XmlDocument Doc)
		{
			XmlElement head = Doc.CreateElement("head", TempSensor.SENSOR_SCHEMA_URL);			

			if (this.SensorType == SensorTypeEnum.None)
				return false;

			this.AddNode(ref Doc, ref head, "version", TempSensor.SENSOR_VERSION);
			this.AddNode(ref Doc, ref head, "name", this.Name);
			this.AddNode(ref Doc, ref head, "description", this.Description);

			Doc.DocumentElement.AppendChild(head);

			return true;
		}

		protected bool SaveLinear(ref XmlDocument Doc)
		{
			XmlElement cal = Doc.CreateElement("cal", TempSensor.SENSOR_SCHEMA_URL);
			XmlElement linear = Doc.CreateElement("linear", TempSensor.SENSOR_SCHEMA_URL);

			this.AddNode(ref Doc, ref linear, "slope", this.Slope.ToString("e", this.Language));
			this.AddNode(ref Doc, ref linear, "offset", this.Offset.ToString("e", this.Language));

			cal.AppendChild(linear);
			Doc.DocumentElement.AppendChild(cal);

			return true;
		}

		protected bool SaveRtd(ref XmlDocument Doc)
		{
			XmlElement cal = Doc.CreateElement("cal", TempSensor.SENSOR_SCHEMA_URL);
			XmlElement rtd = Doc.CreateElement("rtd", TempSensor.SENSOR_SCHEMA_URL);

			this.AddNode(ref Doc, ref rtd, "bias", this.Bias.ToString("e", this.Language));
			this.AddNode(ref Doc, ref rtd, "r0c", this.ShhA.ToString("N", this.Language));
			this.AddNode(ref Doc, ref rtd, "beta1", this.ShhB.ToString("e", this.Language));
			this.AddNode(ref Doc, ref rtd, "beta2", this.ShhC.ToString("e", this.Language));

			cal.AppendChild(rtd);
			Doc.DocumentElement.AppendChild(cal);

			return true;
		}

		protected bool SaveThermistor(XmlDocument Doc)
		{
			XmlElement cal = Doc.CreateElement("cal", TempSensor.SENSOR_SCHEMA_URL);
			XmlElement therm = Doc.CreateElement("thermistor", TempSensor.SENSOR_SCHEMA_URL);
			XmlElement pairs = Doc.CreateElement("pairs", TempSensor.SENSOR_SCHEMA_URL);

			this.AddNode(ref Doc, ref therm, "bias", this.Bias.ToString("e", this.Language));

			foreach (RTPair rp in this.Pairs)
			{
				XmlElement pair = Doc.CreateElement("pair", TempSensor.SENSOR_SCHEMA_URL);

				this.AddNode(ref Doc, ref pair, "resistance", rp.Resistance.ToString("e", this.Language));
				// Temperatures are written with two decimals, so reloading refits from rounded
				// values and may shift the coefficients.
				this.AddNode(ref Doc, ref pair, "temperature", rp.Temperature.ToString("N", this.Language));

				pairs.AppendChild(pair);
			}

			therm.AppendChild(pairs);
			cal.AppendChild(therm);
			Doc.DocumentElement.AppendChild(cal);

			return true;
		}
	}
}
