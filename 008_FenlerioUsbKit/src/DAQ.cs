using System;
using System.Collections.Generic;
using System.IO;
using NationalInstruments.DAQmx;
using System.Threading;

namespace Fenlerio.UsbKit
{
	/// <summary>
	/// Data acquisition logic
	/// </summary>
	public class DAQ
	{
		#region Members
		/// <summary>
		/// Name of the mutually exclusive IO lock
		/// </summary>
		protected const string IOLOCK_NAME = "WEIUSBKIT_{0}";

		protected Mutex IoLock;
		protected Device IoDevice;

		/// <summary>
		/// Map of open logical resources.
		/// </summary>
		protected Dictionary<IoFunctionEnum, LResource> IoResources;

		/// <summary>
		/// Map of available IO functions.
		/// </summary>
		protected Dictionary<IoFunctionEnum, IoFunction> IoFunctions;

		protected bool InterlockState;
		protected bool HasInterlockChanged;
		#endregion

		/// <summary>
		/// Returns true only when this call created the named mutex, which gives this instance
		/// exclusive use of the device. Fails if this instance already holds a lock.
		/// </summary>
		protected bool AcquireIoLock(string DevName)
		{
			// Format lock name
			string LockName = string.Format(IOLOCK_NAME, DevName);
			bool bIsOwner = false;

			// Check to see if we already have a handle...
			if (null != IoLock) return false;	// Hmmm...

			// Attempt to acquire the mutex
			try
			{
				// With initiallyOwned true, ownership is granted only when the mutex is newly
				// created, and bIsOwner reports that.
				IoLock = new Mutex(true, LockName, out bIsOwner);

				if (bIsOwner) 
				{
					// The owner takes the mutex a second time here; ReleaseIoLock releases both.
					IoLock.WaitOne(0, true);
				}
				else
				{
					// Another process holds the lock. Closing the handle and dropping the reference
					// leaves IoLock null so a later attempt is still allowed.
					IoLock.Close();
					IoLock = null;
				}
			}
			catch (IOException /*ex*/)
			{
				// Should never happen on this type of mutex
				bIsOwner = false;
			}

			// Return results
			return bIsOwner;
		}

		/// <summary>
		/// Grabs a DAQmx device handle to the physical device corresponding
		/// to a supported USB Kit type.
		/// </summary>
		/// <param name="DevName">The canonical name of the device, typically "DevX" where X is the logical ID of the device
		/// DAQmx device.</param>
		/// <returns></returns>
		protected bool GetDevice(string DevName)
		{
			// Result
			bool bRetVal = false;

			// Attempt to grab the device
			try
			{
				// Load the specified device
				this.IoDevice = DaqSystem.Local.LoadDevice(DevName);

				// Success
				bRetVal = true;
			}	// try
			catch (DaqException /*ex*/)
			{
				// nothing to do...
			}	// catch

			// Return the result of the operation
			return bRetVal;
		}

		/// <summary>
		/// Must run on the thread that acquired the mutex, or ReleaseMutex throws.
		/// </summary>
		protected void ReleaseIoLock()
		{
			// Release and close the mutex
			if (null != IoLock)
			{
				// Both acquisitions are released: a mutex still owned when its handle closes keeps
				// its name taken where the runtime does not destroy it on Close (Mono).
				IoLock.ReleaseMutex();
				IoLock.ReleaseMutex();
				IoLock.Close();
			}

			// Set null
			IoLock = null;

			// Clear out handle to device
			this.IoDevice = null;
		}

		/// <summary>
		/// The path has the form device/channel, for example "Dev1/ai0" for LaserCurrentMonitor.
		/// </summary>
		protected bool GetNextResource(LResource Res, ref string ResName)
		{
			// Do we have this IO function?
			if (false == IoFunctions.ContainsKey(Res.IoFunction)) return false;

			// Format IO device string
			ResName = string.Format("{0}/{1}", IoDevice.DeviceID, IoFunctions[Res.IoFunction].IoPath);
			
			// Success
			return true;
		}

		protected bool CreateIoTask(LResource Res, DeviceViewType vt, string Path)
		{
			try
			{
				// What kind of IO is this?
				switch (Res.IoType)
				{
					case IoTypeEnum.IoDigitalIn:
						Res.IoNode = new PResourceDI(ref Res, Path);
						break;
					case IoTypeEnum.IoDigitalOut:
						Res.IoNode = new PResourceDO(ref Res, Path);
						break;
					case IoTypeEnum.IoAnalogOut:
						Res.IoNode = new PResourceAO(ref Res, Path);
						break;
					case IoTypeEnum.IoAnalogInSingleEnded:
					case IoTypeEnum.IoAnalogInDifferential:
						Res.IoNode = new PResourceAI(ref Res, Path);
						break;
				}

				// If Res.IoType matches no case, IoNode may be null, and this line throws into the
				// catch, which returns false.
				Res.IoNode.ModuleType = vt;

				// Done
				return true;
			}	// try
			catch
			{
				return false;
			}	// catch
		}

		protected void AddIoFunction(IoFunctionEnum fn, string path)
		{
			IoFunctions.Add(fn, new IoFunction(fn, path));
		}

		/// <summary>
		/// This is a fixed channel map. Each function appears only once, because AddIoFunction uses
		/// Dictionary.Add.
		/// </summary>
		protected void CreateIoMappings()
		{
			// Create map
			IoFunctions = new Dictionary<IoFunctionEnum, IoFunction>();

			// Add all possible functions...
			AddIoFunction(IoFunctionEnum.LaserSetpoint, "ao0");
			AddIoFunction(IoFunctionEnum.LaserCurrentMonitor, "ai0");
			AddIoFunction(IoFunctionEnum.LaserPowerMonitor, "ai1");
			AddIoFunction(IoFunctionEnum.LaserLimitMonitor, "ai5");
			AddIoFunction(IoFunctionEnum.LaserEnable, "port0/line0");
			AddIoFunction(IoFunctionEnum.LaserLimitFlag, "port0/line2");
			AddIoFunction(IoFunctionEnum.TempSetpoint, "ao1");
			AddIoFunction(IoFunctionEnum.TempActualMonitor, "ai2");
			AddIoFunction(IoFunctionEnum.TempSetMonitor, "ai6");
			AddIoFunction(IoFunctionEnum.TempEnable, "port0/line1");
			AddIoFunction(IoFunctionEnum.AuxInputA, "ai3");
			AddIoFunction(IoFunctionEnum.AuxInputB, "ai7");
		}
		
		/// <summary>
		/// Default constructor
		/// </summary>
		public DAQ()
		{
			// Clear mutex
			IoLock = null;

			// Create empty resource list
			IoResources = new Dictionary<IoFunctionEnum, LResource>();

			// Create IO mappins
			this.CreateIoMappings();
		}

		/// <summary>
		/// Get a reference to the current device.
		/// </summary>
		public Device Device
		{
			get { return IoDevice; }
		}

		/// <summary>
		/// Setup the module to do the IO for a given device (May use multiple resources, such as a temp controller using an
		/// analog out and an analog in for control and feedback.
		/// </summary>
		/// <param name="DevName">The canonical name of the device, typically "DevX" where X is the logical ID of the
		/// DAQmx device.</param>
		/// <returns>Boolean success value.</returns>
		public bool OpenDaq(string DevName)
		{
			if (false == AcquireIoLock(DevName))
			{
				return false;
			}
			
			// Grab the device so we can manipulate it
			if (false == GetDevice(DevName))
			{
				// Worked out, but didn't get device...
				ReleaseIoLock();
				return false;
			}

			// Success!
			return true;
		}

		/// <summary>
		/// Cleanup DAQmx, remove the IO Lock mutex, and free up the device.
		/// </summary>
		public void CloseDaq()
		{
			// The resources are copied first because the release removes entries from IoResources,
			// and a collection cannot change while it is being enumerated.
			List<LResource> Needs = new List<LResource>();

			// Fill list of resources to release
			foreach (KeyValuePair<IoFunctionEnum, LResource> Entry in IoResources)
			{
				Needs.Add(Entry.Value);
			}

			// Release devices
			ReleaseIoResourceList(ref Needs);

			// Release the IO Mutex so other processes can run
			ReleaseIoLock();
		}
		/// <summary>
		/// Allocates the IO resources in the list for the given device view type
		/// and adds them to the active resource list.
		/// </summary>
		/// <param name="Needs">The list of resources to allocate.</param>
		/// <param name="vt">The type of device view that owns the resources.</param>
		public bool AllocateIoResourceList(ref List<LResource> Needs, DeviceViewType vt)
		{
			// Build device name
			Dictionary<string, LResource> Clothes = new Dictionary<string, LResource>();
			string ResPath = "";

			// Allocate each IO resource in the list
			foreach (LResource Res in Needs)
			{
				// Get the path to the resource we need to allocate...
				ResPath = "";
				if (false == this.GetNextResource(Res, ref ResPath))
				{
					// Error: couldn't get a valid resource...
					ReleaseIoResourceList(ref Clothes);
					return false;
				}

				// Create an IO Task for this resource
				if (false == this.CreateIoTask(Res, vt, ResPath))
				{
					// Error: couldn't create the task...
					ReleaseIoResourceList(ref Clothes);
					return false;
				}

				// Put this resource in our clothes list
				Clothes.Add(Res.Label, Res);
			}

			// Put successful resources in the active list
			try
			{
				// If a function is already active, Add throws partway through. The message is
				// shown, the entries of this list are released, and the method returns false.
				foreach (KeyValuePair<string, LResource> Entry in Clothes)
				{
					IoResources.Add(Entry.Value.IoFunction, Entry.Value);
				}
			}
			catch (ArgumentException /*ex*/)
			{
				System.Windows.Forms.MessageBox.Show("Unable to add item to IoResources.");
				ReleaseIoResourceList(ref Clothes);
				return false;
			}

			// Allocated successfully
			return true;
		}

		public bool ReleaseIoResourceList(ref Dictionary<string, LResource> Needs)
		{
			bool bRetVal = true;

			try
			{
				// Convert dictionary to a simple list...
				List<LResource> RelList = new List<LResource>();

				// Fill the list...
				foreach (KeyValuePair<string, LResource> Entry in Needs)
				{
					RelList.Add(Entry.Value);
				}

				// And release as normal.
				bRetVal = this.ReleaseIoResourceList(ref RelList);
			}
			catch
			{
				bRetVal = false;
			}

			return bRetVal;
		}

		/// <summary>
		/// Clearing IoNode drops the reference only; the underlying DAQmx task is not disposed
		/// here.
		/// </summary>
		public bool ReleaseIoResourceList(ref List<LResource> Needs)
		{
			bool bRetVal = true;

			try
			{
				// Do it...
				foreach (LResource ThisOne in Needs)
				{
					// Destroy PResource instance
					ThisOne.IoNode = null;

					// Remove it from our dictionary
					LResource Active;
					if (IoResources.TryGetValue(ThisOne.IoFunction, out Active) && ReferenceEquals(Active, ThisOne))
					{
						IoResources.Remove(ThisOne.IoFunction);
					}
				}
			}
			catch
			{
				bRetVal = false;
			}

			return bRetVal;
		}

		public bool GetResourceList(ref Dictionary<string, LResource> Available)
		{
			// Requires an empty dictionary, so results are never merged into existing entries.
			if (0 != Available.Count) return false;

			foreach (KeyValuePair<IoFunctionEnum, LResource> Entry in IoResources)
			{
				Available.Add(Entry.Value.Label, Entry.Value);
			}

			return true;
		}

		public bool ReadData()
		{
			try
			{
				Type TypeAI = typeof(PResourceAI);
				Type TypeDI = typeof(PResourceDI);

				// Foreach resource
				foreach (KeyValuePair<IoFunctionEnum, LResource> Entry in IoResources)
				{
					// Get the pointer
					LResource Resource = Entry.Value;
					PResource Pres = Resource.IoNode;
					Type PresType = Pres.GetType();

					// Only read the analog and digital inputs
					if (PresType == TypeAI || PresType == TypeDI)
					{
						// Do the read
						if (false == Pres.PerformIO()) return false;
					}
				}
			}
			catch (DaqException /*ex*/)
			{
				// Error occured...
				return false;
			}

			// Success
			return true;
		}

		public bool WriteData()
		{
			try
			{
				Type TypeAO = typeof(PResourceAO);
				Type TypeDO = typeof(PResourceDO);

				// Foreach resource
				foreach (KeyValuePair<IoFunctionEnum, LResource> Entry in IoResources)
				{
					// Get the pointer
					LResource Resource = Entry.Value;
					PResource Pres = Resource.IoNode;
					Type PresType = Pres.GetType();

					if (PresType == TypeAO || PresType == TypeDO)
					{
						// Do the write
						if (false == Pres.PerformIO()) return false;
					}
				}
			}
			catch (DaqException /*ex*/)
			{
				// Error occured...
				return false;
			}

			// Success
			return true;
		}

		/// <summary>
		/// Sets the interlock state to a boolean value.
		/// </summary>
		/// <param name="State">The value to set the interlock state to.
		/// false = no lock condition, true = lock condition.</param>
		public void SetInterlockState(bool State)
		{
			// Set to being true when oldstate doesn't equal newstate
			this.HasInterlockChanged = ((State == InterlockState) ? false : true);
			// Set interlock state to state
			this.InterlockState = State;
			return;
		}
		/// <summary>
		/// Gets the interlock state
		/// </summary>
		/// <returns>Returns true if locked, false if unlocked</returns>
		public bool GetInterlockState()
		{
			return InterlockState;
		}
	}
}
