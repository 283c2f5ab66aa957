/*
 * Collects the CAN drivers from several vendor libraries behind one shared manager that is created
 * on first use, so the app can start the drivers, build a device from a vendor name and list
 * attached hardware. The constructor stores each library's driver instance in a list, and
 * InitializeAllDrivers walks that list. ListAvailableDevices instead queries each vendor directly
 * in its own fixed order and merges the results. Errors are handled one driver at a time, so a
 * failing vendor is reported or skipped while the others still run.
 */
using System;
using System.Collections.Generic;
using CANLib;               // base interface
using KvaserCANLib;
using VectorCANLib;
using PeakCANLib;
using CastorUSBLib;
using SoftingCANLib;
using KomodoCANLib;


namespace CanLoggerApp
{
    class DeviceManager
    {
        /// <summary>
        /// Set on the first read of Instance and returned by every later read.
        /// </summary>
        private static DeviceManager instance;

        List<IDriver> DriverList = null;
        /// <summary>
        /// The order of adds decides the order in which InitializeAllDrivers starts the drivers.
        /// </summary>
        private DeviceManager()
        {
            DriverList = new List<IDriver>();
            DriverList.Add(KvaserDriver.Instance);//For Kvaser
            DriverList.Add(VectorDriver.Instance);
            DriverList.Add(PeakDriver.Instance);
            DriverList.Add(CastorUSBDriver.Instance);
            DriverList.Add(SoftingDriver.Instance);
            DriverList.Add(KomodoDriver.Instance);
        }

        public static DeviceManager Instance
        {
            get
            {
                if (instance == null)
                {
                    instance = new DeviceManager();
                }
                return instance;
            }
        }
        /// <summary>
        /// Calls InitializeBool on each driver in list order and ignores its result. Any exception
        /// is shown by its message in an error box, and the loop then goes on to the next driver.
        /// </summary>
        public void InitializeAllDrivers()
        {
            foreach (IDriver d in DriverList)
            {
                try
                {
                    d.InitializeBool();
                }
                catch (Exception ex)
                {
                    ModernMessageBox.Show(ex.Message.ToString(), "Error!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Matches the vendor string exactly and case-sensitively, so "Kvaser" gives a
        /// CKvaserDevice, while "kvaser" or an unknown vendor returns null, which callers must
        /// check.
        /// </summary>
        public IDevice CreateDevice(string Vendor, string SerialNumber, string Name)
        {
            if (Vendor == "Vector")
            {
                return new VectorDevice(SerialNumber, Name);
            }
            else if (Vendor == "Castor")
            {
                return new CastorUSBDevice(SerialNumber, Name);
            }
            else if (Vendor == "Kvaser")
            {
                return new CKvaserDevice(SerialNumber, Name);
            }
            else if (Vendor == "Peak")
            {
                return new PeakDevice(SerialNumber, Name);
            }
            else if (Vendor == "Softing")
            {
                return new SoftingDevice(SerialNumber, Name);
            }
            else if (Vendor == "Komodo")
            {
                return new KomodoDevice(SerialNumber, Name);
            }
            else
            {
                return null;
            }
        }
		/// <summary>
		/// Gathers devices in the order Kvaser, Castor, Peak, Vector, Softing, Komodo, which
		/// differs from the order in DriverList. Each vendor has its own try block, so an error in
		/// one vendor does not drop devices found earlier.
		/// </summary>
		public List<IDevice> ListAvailableDevices()
        {
            List<IDevice> DeviceList = new List<IDevice>();

            try
            {
                // A DllNotFoundException is swallowed, so a vendor whose native library is absent
                // adds no devices and shows nothing. Exception types other than the two caught
                // here leave the method.
                List<IDevice> DevicesInDriver = KvaserDriver.Instance.getDeviceList();
                DeviceList.AddRange(DevicesInDriver);

            }

            catch (DllNotFoundException)
            {
            }
            catch (CANHardwareException ex)
            {
                // Unlike InitializeAllDrivers, this shows ex.ToString(), which includes the
                // exception type and stack trace.
                ModernMessageBox.Show(ex.ToString(), "Error!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            try
            {
                // Castor is asked for a channel count and has no device list, so one device is
                // built per index. A count of 3 builds devices 0, 1 and 2, and a count of 0 adds
                // none.
                int numberOfDevices = CastorUSBDriver.Instance.GetNumberOfChannels();
                for (int i = 0; i < numberOfDevices; i++)
                {
                    CastorUSBDevice addedDevice = new CastorUSBDevice(i); 
                    DeviceList.Add(addedDevice);
                }
            }
            catch (DllNotFoundException)
            {
            }

            catch (CANHardwareException ex)
            {
                ModernMessageBox.Show(ex.ToString(), "Error!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            try
            {
                List<IDevice> DevicesInDriver = PeakDriver.Instance.getDeviceList();
                DeviceList.AddRange(DevicesInDriver);
            }
            catch (DllNotFoundException)
            {
            }
            catch (CANHardwareException ex)
            {
                ModernMessageBox.Show(ex.ToString(), "Error!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            try
            {
                List<IDevice> DevicesInDriver = VectorDriver.Instance.getDeviceList();
                DeviceList.AddRange(DevicesInDriver);
            }
            catch (DllNotFoundException)
            {
            }
            catch (CANHardwareException ex)
            {
                ModernMessageBox.Show(ex.ToString(), "Error!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            try
            {
                List<IDevice> DevicesInDriver = SoftingDriver.Instance.getDeviceList();
                DeviceList.AddRange(DevicesInDriver);
            }
            catch (DllNotFoundException)
            {
            }
            catch (CANHardwareException ex)
            {
                ModernMessageBox.Show(ex.ToString(), "Error!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            try
            {
                List<IDevice> DevicesInDriver = KomodoDriver.Instance.getDeviceList();
                DeviceList.AddRange(DevicesInDriver);
            }
            catch (DllNotFoundException)
            {
            }
            catch (CANHardwareException ex)
            {
                ModernMessageBox.Show(ex.ToString(), "Error!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            // When no vendor reports hardware this is an empty list, not null.
            return DeviceList;
        }
    }
}
