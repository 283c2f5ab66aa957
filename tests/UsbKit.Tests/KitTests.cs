/*
 * Runs the host's jobs against the simulated kit: listing and opening it, attaching module views
 * and cycling IO. Attach takes a module through KitData, its IO requirements, allocation on the
 * open DAQ and PostAllocInit, in that order; Cycle then reads inputs, lets each module run StartIO
 * and raise the shared interlock flag, applies the flag and writes outputs. Other tests save and
 * reload a configuration file, check module settings against their schemas, convert temperatures
 * for each sensor kind and list sensor files from the sensor folder. The kit is reset in the
 * constructor and an opened DAQ closed in Dispose.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using Fenlerio.UsbKit;
using NationalInstruments.DAQmx;
using Xunit;

// One simulated kit and one named IO lock: the tests take turns.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace UsbKit.Tests
{
	/// <summary>
	/// The host's jobs through the library against the simulated kit. Controls are created, so
	/// DISPLAY must name a running X server.
	/// </summary>
	public class KitTests : IDisposable
	{
		private readonly KitEnum Kit = new KitEnum();
		/// <summary>
		/// Set only by OpenKit; it stays null in tests that never open the kit, and Dispose closes
		/// it only when set.
		/// </summary>
		private DAQ Daq;

		public KitTests()
		{
			// Resetting clears outputs and inputs left by an earlier test; the folder must exist
			// before sensor files are written.
			SimulatedKit.Reset();
			Directory.CreateDirectory(TempSensor.DefaultSensorFolder);
		}

		public void Dispose()
		{
			if (Daq != null) Daq.CloseDaq();
		}

		/// <summary>Lists the kit as the host does, then opens it.</summary>
		private DAQ OpenKit()
		{
			List<string> Devices = new List<string>();
			Assert.True(Kit.GetDeviceList(ref Devices));
			// Exactly one device, the simulated one, must be listed before Devices[0] is opened.
			Assert.Equal(new[] { SimulatedKit.DeviceName }, Devices);
			Daq = new DAQ();
			Assert.True(Daq.OpenDaq(Devices[0]));
			return Daq;
		}

		private T Attach<T>(T Module) where T : DeviceView
		{
			// KitData is set before the requirements are asked for.
			Module.KitData = Kit;
			List<LResource> Reqs = new List<LResource>();
			Assert.True(Module.GetIoRequirements(ref Reqs));
			// Resources are allocated for the module's type, and PostAllocInit runs only once they
			// exist.
			Assert.True(Daq.AllocateIoResourceList(ref Reqs, Module.DeviceType));
			Module.PostAllocInit();
			Assert.NotNull(Module.GetControl());
			return Module;
		}

		/// <summary>The host's IO cycle, repeated until the monitor filters have settled.</summary>
		private bool Cycle(DeviceView Temp, DeviceView Laser, int Count = 40)
		{
			bool Interlock = false;
			for (int i = 0; i < Count; i++)
			{
				Assert.True(Daq.ReadData());
				// The flag is cleared each pass, so a trip only stands if a module raises it in
				// that cycle; the result is that of the last pass.
				Interlock = false;
				if (Temp != null) Temp.StartIO(ref Interlock);
				if (Laser != null) Laser.StartIO(ref Interlock);
				Daq.SetInterlockState(Interlock);
				Assert.True(Daq.WriteData());
			}
			return Interlock;
		}

		private static XmlElement Reparse(string Xml)
		{
			XmlDocument Doc = new XmlDocument();
			Doc.LoadXml(Xml);
			return Doc.DocumentElement;
		}

		[Fact]
		public void LaserSetpointReachesItsOutputAndMonitorsComeBackConverted()
		{
			OpenKit();
			LaserDiodeModule Laser = Attach(new LaserDiodeModule());

			// 0.25 A of the 0.5 A full scale drives half of the 2 V setpoint span.
			Laser.Setpoint = 0.25;
			// The test expects these inputs to read back as Imon 0.3 and Pmon 0.0005 once the 40
			// cycles have settled the filters.
			SimulatedKit.SetAnalogInput("Dev1/ai0", 1.2);
			SimulatedKit.SetAnalogInput("Dev1/ai1", 1.0);
			Cycle(null, Laser);

			Assert.Equal(1.0, SimulatedKit.GetAnalogOutput("Dev1/ao0"), 6);
			// The filter state is rounded each cycle, so it settles a few counts short.
			Assert.Equal(0.3, Laser.Imon, 2);
			Assert.Equal(0.0005, Laser.Pmon, 5);
			// The enable line is driven inverted.
			Laser.Enable = true;
			Cycle(null, Laser, 1);
			Assert.False(SimulatedKit.GetLine("Dev1/port0/line0"));

			// The photodiode range switched with the trimpot at the maximum keeps a setpoint the
			// output can be written with.
			Control View = Laser.GetControl();
			// The trimpot goes to its maximum before the high photodiode range is picked by its
			// radio button, and the following cycle's WriteData must still succeed.
			Laser.Trimpot = Laser.MaxSetpoint;
			((RadioButton)View.Controls.Find("PDRngHighRad", true)[0]).Checked = true;
			Cycle(null, Laser, 1);
		}

		[Fact]
		public void TemperatureInterlockTripsOutsideItsLimitsAndTurnsTheLaserOff()
		{
			OpenKit();
			PTC10K Temp = Attach(new PTC10K());
			LaserDiodeModule Laser = Attach(new LaserDiodeModule());
			// The limits span 1 to 3, so an input of 2.0 lies inside them.
			Temp.TempLimitLow = 1.0;
			Temp.TempLimitHigh = 3.0;
			SimulatedKit.SetAnalogInput("Dev1/ai2", 2.0);
			Assert.False(Cycle(Temp, null));
			// Settings are validated first and applied in a second step; they enable the laser at
			// 0.25 A, which gives 1.0 V, as in the test above.
			Assert.True(Laser.ValidateConfig(Reparse(
				"<device xmlns='http://www.soldanor.com/schema/prod/LDTC0520LD-1.0'><fbmode>current</fbmode>" +
				"<pdrange>low</pdrange><trimpot>0</trimpot><pdxfer>1</pdxfer><setpt>0.25</setpt><enable>true</enable>" +
				"<computepower>false</computepower><ignoretlim>false</ignoretlim></device>")));
			Assert.True(Laser.ApplyValidatedConfig());

			Assert.False(Cycle(Temp, Laser));
			Assert.True(Laser.Enable);
			Assert.Equal(1.0, SimulatedKit.GetAnalogOutput("Dev1/ao0"), 6);

			// 4.5 lies above the high limit: the laser is switched off and the inverted enable
			// line goes true.
			SimulatedKit.SetAnalogInput("Dev1/ai2", 4.5);
			Assert.True(Cycle(Temp, Laser));
			Assert.False(Laser.Enable);
			Assert.True(SimulatedKit.GetLine("Dev1/port0/line0"));

			// 0.5 lies below the low limit, and the temperature module alone raises the trip.
			SimulatedKit.SetAnalogInput("Dev1/ai2", 0.5);
			Assert.True(Cycle(Temp, null));
		}

		[Fact]
		public void UcfSavedAndLoaded()
		{
			OpenKit();
			LDTC22LD Laser = Attach(new LDTC22LD());
			LDTCxx20TC Temp = Attach(new LDTCxx20TC());
			// Values away from the defaults, so a lost field shows in the round trip.
			Laser.Range = LDTC_LDConfig.PDRangeEnum.RangeHigh;
			Laser.Mode = LDTC_LDConfig.FBModeEnum.Power;
			Laser.PDTransferFunction = 2.5;
			Laser.Setpoint = 0.001;
			Temp.SetSource = LDTC_TCConfig.LDTCSourceEnum.Internal;
			Temp.Setpoint = 2.0;
			Temp.TempLimitHigh = 3.0;
			Temp.TempLimitLow = 0.5;

			DAQConfig Cfg = new DAQConfig();
			// A fixed name in the temp folder, overwritten on each run.
			Cfg.ConfigFileName = Path.Combine(Path.GetTempPath(), "UsbKitTests.ucf");
			Cfg.Description = "kit";
			Cfg.Cadence = 500;
			Cfg.AuxInputMode = AuxInputModeEnum.AuxSingleEnded;
			Cfg.Aux1Association = DeviceViewType.LaserDriver;
			Cfg.Aux1Desc = "probe";
			Cfg.GraphParams.Add("Laser IMon");
			Dictionary<string, string> Saved = new Dictionary<string, string>();
			foreach (DeviceView Mod in new DeviceView[] { Laser, Temp })
			{
				XmlElement Elt;
				Assert.True(Mod.GetConfigDocument(out Elt));
				// Each element is kept under DeviceClass, once for saving and once as text to
				// compare with later.
				Cfg.Modules[Mod.DeviceClass] = Elt;
				Saved[Mod.DeviceClass] = Elt.OuterXml;
			}
			Assert.True(Cfg.Save());

			DAQConfig Back = new DAQConfig();
			Back.ConfigFileName = Cfg.ConfigFileName;
			Assert.True(Back.Load());
			Assert.Equal("kit", Back.Description);
			Assert.Equal(500, Back.Cadence);
			Assert.Equal(AuxInputModeEnum.AuxSingleEnded, Back.AuxInputMode);
			Assert.Equal(DeviceViewType.LaserDriver, Back.Aux1Association);
			Assert.Equal("probe", Back.Aux1Desc);
			Assert.Equal(new[] { "Laser IMon" }, Back.GraphParams);
			foreach (DeviceView Mod in new DeviceView[] { Laser, Temp })
			{
				// Resetting to defaults first means equal XML can only come from the loaded file.
				Mod.ResetConfigToDefault();
				Assert.True(Mod.ValidateConfig(Back.Modules[Mod.DeviceClass]));
				Assert.True(Mod.ApplyValidatedConfig());
				XmlElement Elt;
				Mod.GetConfigDocument(out Elt);
				Assert.Equal(Saved[Mod.DeviceClass], Elt.OuterXml);
			}
			Assert.Equal(LDTC_LDConfig.FBModeEnum.Power, Laser.Mode);
			Assert.Equal(2.0, Temp.Setpoint);
		}

		[Fact]
		public void ConfigThatBreaksItsSchemaIsRefused()
		{
			// The test expects Load to return false for this file.
			File.WriteAllText(Path.Combine(Path.GetTempPath(), "UsbKitBroken.ucf"),
				"<config xmlns='http://www.devicemaker.example/schema/format/device-config-1.1'><head>" +
				"<version>device-config-1.1</version><description/><author>x</author></head><mods/><graph>" +
				"<cadence>1</cadence><file/><auxmode>se</auxmode><aux1assoc>laser</aux1assoc><aux2assoc>temp</aux2assoc>" +
				"<aux1desc/><aux2desc/><fields/></graph></config>");
			DAQConfig Cfg = new DAQConfig();
			Cfg.ConfigFileName = Path.Combine(Path.GetTempPath(), "UsbKitBroken.ucf");
			Assert.False(Cfg.Load());
		}

		/// <summary>
		/// Each module accepts the settings it writes, refuses them with one value its schema does
		/// not allow, and has its product images.
		/// </summary>
		[Theory]
		[InlineData(typeof(PTC10K), "setsource", "sideways")]
		[InlineData(typeof(PTCPCB), "tlimhigh", "hot")]
		[InlineData(typeof(LaserDiodeModule), "fbmode", "voltage")]
		[InlineData(typeof(LDTC22LD), "pdrange", "medium")]
		[InlineData(typeof(LDTC1020LD), "enable", "yes")]
		[InlineData(typeof(LDTCxx20TC), "usecal", "maybe")]
		[InlineData(typeof(LDTC22TC), "setpoint", "warm")]
		[InlineData(typeof(PLD12K5CH), "setpt", "max")]
		public void ModuleSettingsAreCheckedAgainstTheirSchema(Type ModuleType, string Field, string BadValue)
		{
			// Default-constructed modules, not attached to the kit.
			DeviceView Mod = (DeviceView)Activator.CreateInstance(ModuleType);
			XmlElement Elt;
			Assert.True(Mod.GetConfigDocument(out Elt));
			XmlElement Good = Reparse(Elt.OuterXml);
			Assert.True(Mod.ValidateConfig(Good));

			// Only the first element with that tag name is changed.
			Good.GetElementsByTagName(Field)[0].InnerText = BadValue;
			Assert.False(Mod.ValidateConfig(Good));

			Image Img;
			// Both image kinds must load; only the full image's width is checked.
			Assert.True(Mod.GetProductImage(out Img, ImageTypeEnum.ImageThumbnail));
			Assert.True(Mod.GetProductImage(out Img, ImageTypeEnum.ImageFull));
			Assert.True(Img.Width > 0);
		}

		[Fact]
		public void SensorConversionsForEachKind()
		{
			// Pairs are (resistance, temperature) with a bias of 10e-6, so 10000 at 25 gives 10000
			// x 10e-6 = 0.1.
			RTPair[] Pairs = { new RTPair(32650, 0), new RTPair(10000, 25), new RTPair(3602, 50) };
			TempSensor Therm = TempSensor.CreateSensor(Pairs, 10e-6, "T10K", "thermistor");
			TempSensor Rtd = TempSensor.CreateSensor(100.0, 3.9083e-3, -5.775e-7, 1e-3, "PT100", "rtd");
			TempSensor Lin = TempSensor.CreateSensor(0.01, -2.7315, "LM", "linear");
			// The editor's Linear tab fits the line through two (volts, °C) pairs.
			TempSensor Fit = new TempSensor();
			Fit.SensorType = SensorTypeEnum.Linear;
			Fit.Pairs[0] = new RTPair(2.7315, 0);
			Fit.Pairs[1] = new RTPair(3.7315, 100);
			// The fit is made from the two pairs before any conversion: 1 V across 100, so 3.7315
			// reads 100 and 2.7315 reads 0.
			Assert.True(Fit.InvertForLinear());
			TempSensor Std = TempSensor.StandardThermistorList[4];

			// Thermistor: resistance times bias at the fitted points, and back.
			Assert.Equal(0.1, Therm.TempToSourceUnits(25), 4);
			// 3602 x 10e-6 = 0.03602, the bias times the 50 degree pair, reads back as 50.
			Assert.Equal(50.0, Therm.SourceUnitsToTemp(3602 * 10e-6), 2);
			// Steinhart-Hart coefficients given directly: a 10 kΩ part near 25 °C.
			Assert.Equal(0.1, Std.TempToSourceUnits(25), 2);
			// RTD: Callendar-Van Dusen at 100 °C is 138.5 Ω, read at 1 mA.
			Assert.Equal(0.1385055, Rtd.TempToSourceUnits(100), 5);
			Assert.Equal(100.0, Rtd.SourceUnitsToTemp(0.1385055), 3);
			// Linear: 10 mV/K with the offset at 0 °C.
			Assert.Equal(0.25, Lin.TempToSourceUnits(25), 6);
			Assert.Equal(25.0, Lin.SourceUnitsToTemp(0.25), 6);
			Assert.Equal(100.0, Fit.SourceUnitsToTemp(3.7315), 6);
			Assert.Equal(2.7315, Fit.TempToSourceUnits(0), 6);
			// Every kind, the fitted one included, must pass the validity check.
			foreach (TempSensor S in new[] { Therm, Rtd, Lin, Fit })
				Assert.True(S.IsSensorValid());
		}

		[Fact]
		public void TspSavedLoadedAndListedFromTheSensorFolder()
		{
			TempSensor[] Sensors = {
				TempSensor.CreateSensor(new[] { new RTPair(32650, 0), new RTPair(10000, 25), new RTPair(3602, 50) }, 10e-6, "T10K", "thermistor"),
				TempSensor.CreateSensor(1000.0, 3.9083e-3, -5.775e-7, 1e-3, "PT1000", "rtd"),
				TempSensor.CreateSensor(0.01, -2.7315, "LM", ""),
				TempSensor.CreateSensor(new[] { new RTPair(32650, 0), new RTPair(10000, 25), new RTPair(3602, 50) }, 10e-6, "SAME", "") };
			// A file whose pairs share a temperature is shown as invalid, not listed.
			Sensors[3].Pairs[2].Temperature = 25;
			// Collects the titles of the error forms the timer closes.
			List<string> Errors = new List<string>();
			// A Forms timer polling every 50 ms closes any visible form titled Sensor Error, so
			// listing can go on without a person to answer.
			Timer Answer = new Timer { Interval = 50 };
			Answer.Tick += delegate
			{
				foreach (Form F in Application.OpenForms.Cast<Form>().Where(F => F.Visible && F.Text == "Sensor Error").ToList())
				{
					Errors.Add(F.Text);
					F.Close();
				}
			};
			try
			{
				// Only the three valid sensors are round-tripped; each reload is checked by its
				// conversion at 30 degrees.
				foreach (TempSensor S in Sensors.Take(3))
				{
					string FileName = Path.Combine(TempSensor.DefaultSensorFolder, S.Name + TempSensor.DefaultExtension);
					Assert.True(S.SaveFile(FileName));
					TempSensor Back = new TempSensor();
					Assert.True(Back.LoadFile(FileName));
					Assert.Equal(S.SensorType, Back.SensorType);
					Assert.Equal(S.Name, Back.Name);
					Assert.Equal(S.TempToSourceUnits(30), Back.TempToSourceUnits(30), 6);
				}
				// The invalid sensor still saves; it is refused only when listed.
				Assert.True(Sensors[3].SaveFile(Path.Combine(TempSensor.DefaultSensorFolder, "SAME" + TempSensor.DefaultExtension)));
				// A file that is not XML fails to load and is left out of the list without a message.
				string Broken = Path.Combine(TempSensor.DefaultSensorFolder, "BROKEN" + TempSensor.DefaultExtension);
				File.WriteAllText(Broken, "<tsp");
				Assert.False(new TempSensor().LoadFile(Broken));
				List<TempSensor> Listed = new List<TempSensor>();
				Answer.Start();
				Assert.True(Kit.GetSensorList(ref Listed));
				// Only the three valid files are expected, compared in ordinal order since the
				// listing order is not fixed by the test.
				Assert.Equal(new[] { "LM", "PT1000", "T10K" }, Listed.Select(S => S.Name).OrderBy(N => N, StringComparer.Ordinal));
				// One message is expected, raised by the SAME file.
				Assert.Single(Errors);
			}
			finally
			{
				Answer.Dispose();
				// Cleanup removes the SAME and BROKEN files too, even when an assertion failed.
				foreach (string Name in Sensors.Select(S => S.Name).Concat(new[] { "BROKEN" }))
					File.Delete(Path.Combine(TempSensor.DefaultSensorFolder, Name + TempSensor.DefaultExtension));
			}
		}
	}
}
