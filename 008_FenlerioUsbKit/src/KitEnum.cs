using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Reflection;
using System.Security.Permissions;
using NationalInstruments.DAQmx;

namespace Fenlerio.UsbKit
{
	/// <summary>
	/// Matches a DAQmx device by both product number and category.
	/// </summary>
	public class DaqDeviceType
	{
		public ProductCategory DeviceType;
		public Int64 DeviceId;

		public bool DoesMatch(Int64 id, ProductCategory cat)
		{
			return (id == DeviceId && cat == DeviceType);
		}

		public DaqDeviceType(Int64 id, ProductCategory cat)
		{
			DeviceId = id;
			DeviceType = cat;
		}
	}

	public class KitEnum
	{
		/// <summary>
		/// SENSOR_PATH is not used by GetSensorList, which builds its own path from
		/// CommonDocuments.
		/// </summary>
		protected const string SENSOR_PATH = "{0}\\sensors";
		protected const string DEVICE_PATH = "devices";
		protected const string SENSOR_EXT = ".tsp";
		protected List<DaqDeviceType> SupportedDevices;
		/// <summary>
		/// Holds full paths of sensor files that failed validation, so each file is reported only
		/// once during the life of this instance.
		/// </summary>
		protected List<string> SensorBlacklist;

		public KitEnum()
		{
			SensorBlacklist = new List<string>();
			SupportedDevices = new List<DaqDeviceType>();

			SupportedDevices.Add(new DaqDeviceType(0x717B, ProductCategory.UsbDaq));
			SupportedDevices.Add(new DaqDeviceType(0x76BF, ProductCategory.UsbDaq));
		}

		// Reads a directory enumerating all the files with a certain extension and loading them
		// into TempSensor instances which are stored in the SensorList
		public bool GetSensorList(ref List<TempSensor> SensorList)
		{
			// Select all the tsp files
			string[] FileList;
			string DirSpec = string.Format("*{0}", SENSOR_EXT);
			
			string DataPath = Path.Combine(
				Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments),
				"Fenlerio", "Sensors");

			// The list is cleared even when the directory is missing and false is returned.
			SensorList.Clear();

			// Does path exist?
			if (false == Directory.Exists(DataPath)) return false;

			// Get the list
			FileList = Directory.GetFiles(DataPath, DirSpec, SearchOption.TopDirectoryOnly);

			// Load the items
			foreach (string Path in FileList)
			{
				// Skip files that are blacklisted...
				if (SensorBlacklist.Contains(Path)) continue;

				TempSensor NewSensor = new TempSensor();
				// Files that fail to load are skipped without a message and are not blacklisted,
				// so they are retried on the next scan.
				if (NewSensor.LoadFile(Path))
				{
					// Worked, validate it goes in the collection...
					if (NewSensor.IsSensorValid())
					{
						// Put in list
						SensorList.Add(NewSensor);
					}
					else
					{
						// Not valid... user must have done something to the file...
						SensorBlacklist.Add(Path);
						string Msg = string.Format(
							"The \"{0}\" sensor ({1}) from the file \"{2}\" contains invalid configuration data.  It will not be available for use in the application.",
							NewSensor.Name, NewSensor.Description, Path);
						MessageBox.Show(Msg, "Sensor Error", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					}
				}
				NewSensor = null;
			}

			// Done
			return true;
		}

		/// <summary>
		/// Only devices this process can lock are listed. A kit already opened by another process
		/// is skipped silently.
		/// </summary>
		public bool GetDeviceList(ref List<string> DeviceList)
		{
			bool bRetVal = false, bFound = false;
			DAQ Task;

			try
			{
				// Grab the systems devices
				DaqSystem System = DaqSystem.Local;

				foreach (string DevName in System.Devices)
				{
					Task = new DAQ();
					// Each device is opened only long enough to read its product number, and then
					// closed.
					if (Task.OpenDaq(DevName))
					{
						// Is it a device we know about?
						bFound = false;
						foreach(DaqDeviceType Type in SupportedDevices)
						{
							if (Type.DoesMatch(Task.Device.ProductNumber, Task.Device.ProductCategory))
							{
								bFound = true;
								break;
							}
						}

						// Save as known device
						if (bFound) DeviceList.Add(DevName);

						// Clear device for subsequent nihilistic polling
						Task.CloseDaq();
					}
				}

				bRetVal = true;
			}
			
			// Return error
			catch { bRetVal = false; }

			// Return results
			return bRetVal;
		}

		/// <summary>
		/// Every public DeviceView subclass in each DLL is instantiated. A subclass with no public
		/// parameterless constructor, or an abstract one, throws, and only that type is skipped.
		/// </summary>
		public bool GetModules(ref List<DeviceView> Modules)
		{
			// Select all the dll files
			string[] FileList;
			string DirSpec = string.Format("*.dll");
			string PluginDir = Path.Combine(Application.StartupPath, DEVICE_PATH);

			// Sanity check: does the directory exist?
			if (false == Directory.Exists(PluginDir)) return false;

			// Clear current devices
			Modules.Clear();

			// Get the list
			FileList = Directory.GetFiles(PluginDir, DirSpec, SearchOption.TopDirectoryOnly);

			// Load the items
			foreach (string Path in FileList)
			{
				Assembly thisAssembly = null;
				DeviceView thisDeviceView = null;
				try
				{
					// LoadFile assemblies stay loaded for the life of the AppDomain. Clearing the
					// reference in finally does not unload them.
					thisAssembly = System.Reflection.Assembly.LoadFile(Path);

					// walk through each type in the assembly looking for our class
					foreach (Type thisType in thisAssembly.GetExportedTypes())
					{
						if (thisType.IsSubclassOf(typeof(DeviceView)))
						{
							// create an instance of the object
							try
							{
								thisDeviceView = (DeviceView)thisAssembly.CreateInstance(thisType.FullName);
							}
							catch
							{
								continue;
							}

							Modules.Add(thisDeviceView);
						}
					}
				}
				catch
				{
				}
				finally
				{
					// Release references...
					thisAssembly = null;
					thisDeviceView = null;
				}
			}

			// Done
			return true;
		}
	}
}
