// Stands in for the USB DAQ kit itself (the hardware behind NI-DAQmx): one device, "Dev1", whose
// analog outputs, analog inputs and digital lines keep the values written to them or set by a test.
using System;
using System.Collections.Generic;

namespace NationalInstruments.DAQmx
{
	/// <summary>
	/// The simulated kit. Analog outputs keep what a writer sent; analog inputs return what
	/// SetAnalogInput put there (clipped to the channel's range as an ADC would); a digital line
	/// keeps the last state written or set, and a reader of that line gets it back.
	/// </summary>
	public static class SimulatedKit
	{
		public const string DeviceName = "Dev1";
		public const long ProductNumber = 0x717B;

		private static readonly object Sync = new object();
		private static readonly Dictionary<string, double> Analog = new Dictionary<string, double>(StringComparer.OrdinalIgnoreCase);
		private static readonly Dictionary<string, bool> Lines = new Dictionary<string, bool>(StringComparer.OrdinalIgnoreCase);

		static SimulatedKit()
		{
			Reset();
		}

		/// <summary>Puts every channel back to 0 V / low.</summary>
		public static void Reset()
		{
			lock (Sync)
			{
				Analog.Clear();
				Lines.Clear();
				for (int i = 0; i < 8; i++) Analog[DeviceName + "/ai" + i] = 0.0;
				for (int i = 0; i < 2; i++) Analog[DeviceName + "/ao" + i] = 0.0;
				for (int i = 0; i < 8; i++) Lines[DeviceName + "/port0/line" + i] = false;
				for (int i = 0; i < 4; i++) Lines[DeviceName + "/port1/line" + i] = false;
			}
		}

		/// <summary>Sets the voltage an analog input (e.g. "Dev1/ai0") reads.</summary>
		public static void SetAnalogInput(string path, double volts)
		{
			SetAnalog(path, volts);
		}

		/// <summary>The voltage last written to an analog output (e.g. "Dev1/ao0").</summary>
		public static double GetAnalogOutput(string path)
		{
			return GetAnalog(path);
		}

		/// <summary>Drives a digital line (e.g. "Dev1/port0/line2") from outside.</summary>
		public static void SetLine(string path, bool state)
		{
			lock (Sync) { CheckLine(path); Lines[path] = state; }
		}

		/// <summary>The state of a digital line.</summary>
		public static bool GetLine(string path)
		{
			lock (Sync) { CheckLine(path); return Lines[path]; }
		}

		internal static bool IsAnalog(string path)
		{
			lock (Sync) return Analog.ContainsKey(path);
		}

		internal static void CheckAnalog(string path)
		{
			if (!IsAnalog(path))
				throw new DaqException(string.Format("Physical channel \"{0}\" does not exist on this device.", path));
		}

		internal static void CheckLine(string path)
		{
			if (!Lines.ContainsKey(path))
				throw new DaqException(string.Format("Digital line \"{0}\" does not exist on this device.", path));
		}

		internal static void SetAnalog(string path, double volts)
		{
			lock (Sync) { CheckAnalog(path); Analog[path] = volts; }
		}

		internal static double GetAnalog(string path)
		{
			lock (Sync) { CheckAnalog(path); return Analog[path]; }
		}
	}
}
