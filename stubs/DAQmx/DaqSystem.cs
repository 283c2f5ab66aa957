// Stands in for NI-DAQmx's DaqSystem and Device: the local system lists the one simulated kit.
using System;

namespace NationalInstruments.DAQmx
{
	public enum ProductCategory
	{
		Unknown,
		UsbDaq
	}

	public sealed class DaqSystem
	{
		private static readonly DaqSystem LocalSystem = new DaqSystem();

		private DaqSystem()
		{
		}

		public static DaqSystem Local
		{
			get { return LocalSystem; }
		}

		public string[] Devices
		{
			// Always lists just the simulated kit, whereas NI-DAQmx lists the devices actually
			// configured on the computer.
			get { return new string[] { SimulatedKit.DeviceName }; }
		}

		public Device LoadDevice(string deviceName)
		{
			if (!string.Equals(deviceName, SimulatedKit.DeviceName, StringComparison.OrdinalIgnoreCase))
				throw new DaqException(string.Format("Device \"{0}\" is not present.", deviceName));
			return new Device(SimulatedKit.DeviceName, SimulatedKit.ProductNumber, ProductCategory.UsbDaq);
		}
	}

	public class Device
	{
		internal Device(string id, long productNumber, ProductCategory category)
		{
			DeviceID = id;
			ProductNumber = productNumber;
			ProductCategory = category;
		}

		public string DeviceID { get; private set; }
		public long ProductNumber { get; private set; }
		public ProductCategory ProductCategory { get; private set; }
	}

	public class DaqException : Exception
	{
		public DaqException(string message) : base(message)
		{
		}
	}
}
