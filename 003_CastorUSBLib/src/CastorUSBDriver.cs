using System;
using System.Collections.Generic;
using CANLib;

namespace CastorUSBLib
{
	/// <summary>
	/// Singleton IDriver for castorDriver.dll. One device per driver channel.
	/// </summary>
	public class CastorUSBDriver : IDriver
	{
		private static CastorUSBDriver instance = null;
		private CastorUSBDriver() { }

		public static CastorUSBDriver Instance
		{
			get
			{
				if (instance == null)
				{
					instance = new CastorUSBDriver();
				}
				return instance;
			}
		}

		private void Initialize()
		{
			canStatus status = MyImportedCastorUSBDll.canInitializeLib();
			if (status != canStatus.castorOK)
				throw new CastorUSBHWException("Error initializing driver, " + status);
		}

		/// <summary>
		/// Returns false when the driver DLL is missing, built for the other bitness, or fails to
		/// initialize.
		/// </summary>
		public bool InitializeBool()
		{
			try
			{
				Initialize();
			}
			catch (CastorUSBHWException)
			{
				return false;
			}
			catch (DllNotFoundException)
			{
				return false;
			}
			catch (BadImageFormatException)
			{
				return false;
			}
			return true;
		}

		public List<IDevice> getDeviceList()
		{
			List<IDevice> devlist = new List<IDevice>();
			int num = GetNumberOfChannels();
			for (int channel = 0; channel < num; channel++)
			{
				devlist.Add(new CastorUSBDevice(channel));
			}
			return devlist;
		}

		public int GetNumberOfChannels()
		{
			int count = 0;
			canStatus status = MyImportedCastorUSBDll.canGetNumberOfChannels(ref count);
			if (status != canStatus.castorOK)
				throw new CastorUSBHWException("Error receiving channels, " + status);
			return count;
		}
	}
}
