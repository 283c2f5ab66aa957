/*
 * Wraps one channel of a Kvaser CAN interface as a CANLib.IDevice, calling the driver through
 * MyImportedKvaserDll. OpenChannel obtains a handle and sets bitrate, filters and timing. GoOnBus
 * starts traffic and stores the driver's receive event handle. StartListening runs ReadLoop on its
 * own thread, which waits on that event, drains the receive queue and raises message and
 * chip-state events. Close and Dispose stop the thread and release the handle. Every driver call
 * from every instance is serialized on the one static lock object.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Runtime.InteropServices;
using System.Diagnostics;

namespace KvaserCANLib
{
	public class CKvaserDevice : CANLib.IDevice
	{
		public CKvaserDevice(int ChannelNumber)
		{
			uint uiTotalVal = 0; string sName = "";
			// The status of this first query alone decides whether the device counts as plugged
			// in; the second query's status is ignored.
			canStatus cstat = KvaserDriver.Instance.canGetChannelData(ChannelNumber, 26, ref sName);

			KvaserDriver.Instance.canGetChannelData(ChannelNumber, 6, ref uiTotalVal);


			// For example, a device name with channel value 1 becomes "<name> (Channel 1 )".
			string s = sName.ToString() + " (Channel " + uiTotalVal.ToString() +" )";

			base.Name = s;
			_kvaserChannel = ChannelNumber;
			// HardwareSerialNumber reads from _kvaserChannel, so the channel must be stored on the
			// line above before this runs.
			base.SerialNumber = HardwareSerialNumber;

			if (cstat == canStatus.canOK)
				_isPluggedIn = true;
			else
				_isPluggedIn = false;
		}

	

		/// <summary>
		/// Builds a device known only by serial number and name, with no channel, so it stays
		/// unplugged until CheckPluggedIn finds a match.
		/// </summary>
		public CKvaserDevice(String SerialNumber, String Name)
		{
			base.Name = Name;
			base.SerialNumber = SerialNumber;
			_isPluggedIn = false;

		}

		/// <summary>
		/// Channel number is set to <0 if it is not plugged in, Call this function to update
		/// </summary>
		public override void CheckPluggedIn()
		{
			// Takes a fresh driver enumeration and copies the channel from any entry that Equals
			// this one; with no match the device ends unplugged with channel -1.
			List<CANLib.IDevice> lstDevicesAvailable = KvaserDriver.Instance.getDeviceList();

			_isPluggedIn = false;
			_kvaserChannel = -1;

			foreach (CANLib.IDevice dev in lstDevicesAvailable)
			{
				if (dev.Equals(this))
				{
					CKvaserDevice d = (CKvaserDevice)dev;
					_isPluggedIn = true;
					_kvaserChannel = d._kvaserChannel;

				}

			}
		}

		private bool _receiveThreadRun;

		private Thread _receiveThread;

		private bool _isPluggedIn;
		private bool _openExclusive;

		private bool _noInitAccess;
		private bool _warningNoInitAccess;

		public override Boolean HasWarnings
		{
			// Set by OpenChannel when the channel could only be opened on the retry without
			// init-access.
			get { return _warningNoInitAccess; }
		}

		public override String Warnings
		{
			get
			{
				if (_warningNoInitAccess)
					return "No init-access, cannot change bitrate";
				else
					return "";
			}
		}

		/// <summary>
		/// Serial Number fetched from the hardware!
		/// </summary>
		public String HardwareSerialNumber
		{
			get
			{
				// If the driver call fails, the value stays 0, so the result is "0".
				ulong ulTotalVal = 0;
				// Read out the Serial Number
				MyImportedKvaserDll._canGetChannelData_uquad(this._kvaserChannel, 7, ref ulTotalVal, 8u);
				String sName = ulTotalVal.ToString();

				if (sName == "") sName = "0";

				return sName;
			}
		}

		public override Boolean isPluggedIn
		{
			get { return _isPluggedIn; }
		}

		public override Boolean SupportsSilentMode
		{
			get
			{
				ulong ulTotalVal=0;
				// A value of 0, including a failed read, counts as supporting silent mode; only
				// the listed values return false.
				MyImportedKvaserDll._canGetChannelData_uquad(this._kvaserChannel, 11, ref ulTotalVal, 8u);
				
				if (ulTotalVal == 0) return true;
				if (ulTotalVal == 2026405030291536) return false;
				if (ulTotalVal == 2026405030274072) return false;
				if (ulTotalVal == 2026405030281493) return false;
				if (ulTotalVal == 2026405030281251) return false;
				if (ulTotalVal == 2026405030290467) return false;
				if (ulTotalVal == 2026405030281846) return false;
				if (ulTotalVal == 2026405030287250) return false;

				//All the other cards support silent, return true!
				return true;
			}
		}

		public override event CANLib.NewCanMsgDelegate CanMessageEvent;
		public override event CANLib.DeviceUnplugged onDeviceUnplugged;

		public override event CANLib.CANChipStateChangeDelegate onCANChipStateChange;

		public override event CANLib.ForceCANtraceToGoOffBus forceCANtraceToGoOffBusHandle;

		
		public override void SendCan(CANLib.CanMessageData msg)
		{
		
			// Extended ids use 4 and standard ids use 2, with 1 added for remote frames; an
			// extended remote frame sends 4|1 = 5.
			uint flags = (uint)0;


			if (msg.isExtended)
				flags = 4u;
			else
				flags = 2u; // 11 bit

			if (msg.isRemoteFrame)
				flags = (flags | 1u);

			canStatus cst;

			lock (staticLockObj)
			{
				cst = MyImportedKvaserDll.canWrite(this._kvaserHandle, (int)msg.CanId_29bit, msg.CanData, msg.Dlc, (uint)flags);

				// A full transmit buffer does not throw, so such a frame is dropped without an
				// error reaching the caller.
				if (cst != canStatus.canOK && cst != canStatus.canERR_TXBUFOFL)
					throw new KvaserHWException("Error sending message, ch:" + msg.SoftwareChannel + " " + cst.ToString());
			}

		}

		public void canIoCtl(uint func, ref uint val)
		{
			lock (staticLockObj)
			{
				// The last argument is the buffer size in bytes: 4 for a uint here, 8 for
				// canUserIoPortData in the other overload.
				canStatus cst = MyImportedKvaserDll._canIoCtl_uint(this._kvaserHandle, func, ref val, 4u);
				if (cst != canStatus.canOK)
					throw new KvaserHWException("Error canIOCtrl, " + cst.ToString());
			}
		}

		public void canIoCtl(uint func, ref canUserIoPortData val)
		{
			lock (staticLockObj)
			{
				canStatus cst = MyImportedKvaserDll._canIoCtl_uipd(_kvaserHandle, func, ref val, 8u);
				if (cst != canStatus.canOK)
					throw new KvaserHWException("Error canIOCtrl, " + cst.ToString());
			}
		}

		public override void StopListening()
		{
			try
			{
				// ReadLoop checks this flag after every wait of at most 50 ms, so the 100 ms join
				// normally lets it end.
				_receiveThreadRun = false;
				_receiveThread.Join(100);

			}
			catch (Exception e)
			{
				throw e;
			}
		}

		public override void StartListening()
		{

			try
			{
				// The thread runs ReadLoop until _receiveThreadRun is cleared or a
				// KvaserHWException ends it.
				_receiveThread = new System.Threading.Thread(ReadLoop);
				_receiveThread.Priority = System.Threading.ThreadPriority.AboveNormal;

				_receiveThread.Name = "Reading From Kvaser thread channel" + this._kvaserChannel + " Serial Number " + SerialNumber;


				_receiveThreadRun = true;
				_receiveThread.Start();
				Thread.Sleep(1);

			}
			catch (Exception e)
			{
				throw e;
			}
		}

		int m_threadsRunning;
		/// <summary>
		/// Static, so one lock serializes driver calls across all CKvaserDevice instances; C# locks
		/// are reentrant, so the nested locks in OpenChannel's calls to SetUpBus do not deadlock.
		/// </summary>
		static object staticLockObj = new object(); //lock on static objcts


		[DllImport("kernel32.dll", SetLastError = true)]
		private static extern int WaitForSingleObject(int handle, int timeOut);

		enum WaitResults : int
		{
			WAIT_OBJECT_0 = 0,
			WAIT_ABANDONED = 128,
			WAIT_TIMEOUT = 258,
			INFINITE = 65535,
			WAIT_FAILED = -1
		}

		/// <summary>
		/// GoOnBus replaces this with the event handle that ReadLoop waits on.
		/// </summary>
		private uint _eventHandle = 1;
		private int _kvaserChannel = -1;
		/// <summary>
		/// Any negative value means no open handle; -100 is the closed state and OpenChannel checks
		/// for &gt;= 0.
		/// </summary>
		private int _kvaserHandle = -100;
		public const int WM__CANLIB = 0x43E2;
		public const int canVERSION_CANLIB32_VERSION = 0;
		public const int canVERSION_CANLIB32_PRODVER = 1;
		public const int canOBJBUF_TYPE_AUTO_RESPONSE = 1;
		public const int canOBJBUF_TYPE_PERIODIC_TX = 2;
		public const int canOBJBUF_AUTO_RESPONSE_RTR_ONLY = 1;
		public void ReadLoop()
		{
			try
			{
				// Counted up here and down in the finally block; ThreadsRunning reports the count.
				m_threadsRunning++;
				CANLib.CanMessageData recMsg = new CANLib.CanMessageData();
				canStatus cst;

				int id = 0;
				uint flags = 0;
				uint dlc = 0;
				uint time = 0;
				uint status = 0;

				byte[] pData = new byte[41]; //Highest number for DLC = 15, 9 that turn into 8
				WaitResults result = WaitResults.WAIT_OBJECT_0;
				cst = canStatus.canERR__RESERVED;
				while (_receiveThreadRun)
				{
					// _eventHandle is read on each pass, so the loop waits on whatever handle
					// GoOnBus stored most recently.
					result = (WaitResults)WaitForSingleObject((int)_eventHandle, 50);

					if(!_receiveThreadRun) break;
					if (result == WaitResults.WAIT_TIMEOUT) continue;


					if (result == WaitResults.WAIT_FAILED)
						throw new Exception("Wait Failed in Kvaser Read Thread (" + base.Name + ")");

                    // Once the event fires, reads repeat until the driver reports canERR_NOMSG,
                    // draining every queued frame before the next wait.
                    while (_receiveThreadRun)
                    {
                        lock (staticLockObj)
                        {
                            cst = MyImportedKvaserDll.canRead(this._kvaserHandle, out id, pData, out dlc, out flags, out time);
                            if (cst == canStatus.canERR_NOMSG) break;
                            if (cst == canStatus.canERR_HARDWARE) throw new KvaserHWException("Hardware error " + cst.ToString());
                            if (cst == canStatus.canERR_INTERNAL) throw new KvaserHWException("Hardware error " + cst.ToString());

                            MyImportedKvaserDll.canReadStatus(_kvaserHandle, ref status); //Not prone to error, since handle exists

                        }

                        // Only the low four status bits are compared. For example, after
                        // RequireChipStateEvent sets 0xff, a status of 8 gives 8 != 15, so an
                        // ACTIVE event is raised.
                        if ((status & (0x0f)) != (uiprevChipStateFlags & 0x0f))
                        {
                            CANLib.ChipInfo s1 = new CANLib.ChipInfo();

                            // When several bits are set, the later checks overwrite earlier ones,
                            // so ACTIVE wins over WARNING, BUSOFF and PASSIVE.
                            if ((status & 1u) != 0)
                                s1.CHIPSTATE = CANLib.ECHIPSTATE.PASSIVE;
                            if ((status & 2u) != 0)
                                s1.CHIPSTATE = CANLib.ECHIPSTATE.BUSOFF;
                            if ((status & 4u) != 0)
                                s1.CHIPSTATE = CANLib.ECHIPSTATE.WARNING;
                            if ((status & 8u) != 0)
                                s1.CHIPSTATE = CANLib.ECHIPSTATE.ACTIVE;

                            s1.CHANNEL = this.SoftwareChannel;

                            if (onCANChipStateChange != null) onCANChipStateChange(s1);


                            uiprevChipStateFlags = status;
                            status = 0;
                        }

                        // The chip state is checked even when the read returned an error, but only
                        // a successful read produces a message.
                        if (cst != canStatus.canOK) continue;

                        if ((flags & 4u) > 0)
                            recMsg.isExtended = true;
                        if ((flags & 1u) > 0)
                            recMsg.isRemoteFrame = true;
                        if ((flags & 32u) > 0)
                            recMsg.isErrorFrame = true;

                        recMsg.CanId_29bit = (uint)id;
                        // With the timer scale set to 1000 in OpenChannel, a timestamp of 1500
                        // becomes 1.5.
                        recMsg.Time = (double)Convert.ToDouble(time) / 1000.0;
                        recMsg.Dlc = dlc;

                        for (int i = 0; i < recMsg.Dlc; i += 1)
                            recMsg.CanData[i] += (byte)(pData[i]);


                        recMsg.TXRX = "Rx";

                        recMsg.SoftwareChannel = this.SoftwareChannel;
                        if ((flags & 64u) > 0)
                            recMsg.TXRX = "Tx";

                        if (CanMessageEvent != null)
                            CanMessageEvent(recMsg);
                        // The same recMsg object is reused for every frame, so the handlers must
                        // not keep it after the event returns.
                        recMsg.ClearData();
                    }
				}
			}
			catch (KvaserHWException)
			{

				// Raised only when someone subscribed, so a hardware error ends the thread quietly
				// otherwise.
				onDeviceUnplugged?.Invoke(this);
			}
			finally
			{
				// A hardware error or a stop request both leave the flag cleared, so Close sees
				// that the thread is no longer running.
				_receiveThreadRun = false;
				m_threadsRunning--;


			}



		}

		public override void OpenChannel()
		{

			int iflags = 0;

			// The channel number only comes from the constructor or CheckPluggedIn, so an
			// unplugged device cannot be opened.
			if (!this._isPluggedIn)
				throw new KvaserHWException("Error opening channel because " + base.Name +" Serial No."+base.SerialNumber +" is not plugged in");


			// For example, exclusive with init-access gives 8|128|32 = 168; the retry below turns
			// that into 168^128|256 = 296.
			if(this._openExclusive) iflags |= 8;

			if (_noInitAccess)
				iflags |= 256; //Try without init-access
			else
				iflags |= 128; //Try with init-access

			iflags |= 32;
		

			lock (staticLockObj)
			{
				// Going off bus keeps the handle, so the one of the last time on bus is closed
				// before a new one is opened.
				if (this._kvaserHandle >= 0)
					MyImportedKvaserDll.canClose(this._kvaserHandle);
				this._kvaserHandle = MyImportedKvaserDll.canOpenChannel(_kvaserChannel, iflags);
				// A negative handle is a canStatus error code, which is why it is cast for the
				// exception text.
				if (_kvaserHandle < 0)
				{
					iflags ^= 128;
					iflags |= 256;
					//Try without init access
					this._kvaserHandle = MyImportedKvaserDll.canOpenChannel(_kvaserChannel, iflags);
					if (_kvaserHandle < 0)
						throw new KvaserHWException("Error opening Channel, " + ((canStatus)_kvaserHandle).ToString());
					else
						_warningNoInitAccess = true;
				}
				else
				{
					_warningNoInitAccess = false;
				}

				// Called while the lock is held, so the bitrate is set before any other thread can
				// use the new handle.
				this.SetUpBus();

				//Open All filters
				canStatus cst = MyImportedKvaserDll.canAccept(_kvaserHandle, 0, 3u);
				if (cst != 0)
					throw new KvaserHWException("Error setting filter, " + cst.ToString());
				//Open All filters
				cst = MyImportedKvaserDll.canAccept(_kvaserHandle, 0, 4u);
				if (cst != 0)
					throw new KvaserHWException("Error setting filter, " + cst.ToString());
				//Open All filters
				cst = MyImportedKvaserDll.canAccept(_kvaserHandle, 0, 5u);
				if (cst != 0)
					throw new KvaserHWException("Error setting filter, " + cst.ToString());
				//Open All filters
				cst = MyImportedKvaserDll.canAccept(_kvaserHandle, 0, 6u);
				if (cst != 0)
					throw new KvaserHWException("Error setting filter, " + cst.ToString());


				uint uiSetVal = 0;
				// A nonzero status aborts the opening with the handle still stored, so the next
				// OpenChannel or Close releases it.
				cst = MyImportedKvaserDll._canIoCtl_uint(this._kvaserHandle, 13u, ref uiSetVal, 4u);
				if (cst != 0)
					throw new KvaserHWException("Error setting filter, " + cst.ToString());

				// Set timer scale to milliseconds
				uiSetVal = 1000;
				cst = MyImportedKvaserDll._canIoCtl_uint(this._kvaserHandle, 6u, ref uiSetVal, 4u);
				if (cst != 0)
					throw new KvaserHWException("Error setting timer scale, " + cst.ToString());


				// Set the local txack ON (tx acknowledge)
				uiSetVal = 1;
				cst = MyImportedKvaserDll._canIoCtl_uint(this._kvaserHandle, 7u, ref uiSetVal, 4u);
				if (cst != 0)
					throw new KvaserHWException("Error setting transmit acknowledges, " + cst.ToString());


			}

		}


		public override void GoOnBus()
		{
			// isOnBus is set only after both driver calls succeed, so a failure leaves the device
			// marked off bus.
			if (base.isOnBus) return;

			lock (staticLockObj)
			{
				canStatus cst = MyImportedKvaserDll.canBusOn(this._kvaserHandle);
				if (cst != canStatus.canOK)
					throw new KvaserHWException("Error going On Bus, " + cst.ToString());

				if (cst == canStatus.canOK)
				{
					// The driver writes its receive event handle into _eventHandle, which ReadLoop
					// waits on.
					cst = MyImportedKvaserDll._canIoCtl_uint(_kvaserHandle, 14u, ref this._eventHandle, 4u);
					if (cst != canStatus.canOK)
						throw new KvaserHWException("Error canIoCtl, " + cst.ToString());
				}
			}

			base.isOnBus = true;

		}

		public override void GoOffBus()
		{
			if (!base.isOnBus) return;

			lock (staticLockObj)
			{
				// The handle stays open here; OpenChannel or Close releases it.
				canStatus cst = MyImportedKvaserDll.canBusOff(this._kvaserHandle);
				if (cst != canStatus.canOK)
					throw new KvaserHWException("Error going Off Bus, " + cst.ToString());
			}


			base.isOnBus = false;
		}

		public bool OpenExclusive
		{
			get { return _openExclusive; }
			set { _openExclusive = value; }
		}

		public bool NoInitAccess
		{
			get { return _noInitAccess; }
			set { _noInitAccess = value;  }
		}


		public override void Close()
		{
			// Each step runs in its own try block, so a failure in one step does not stop the
			// thread abort or the handle close.
			_warningNoInitAccess = false;
			try
			{
				if (_receiveThreadRun)
				{
					_receiveThreadRun = false;
					_receiveThread.Join(100);
				}
			}
			catch (Exception)
			{

			}

			try
			{
				if (_receiveThread != null)
				{
					_receiveThread.Abort();
					_receiveThread = null;
				}
			}
			catch (Exception)
			{

			}

			try
			{
				lock (staticLockObj)
				{
					MyImportedKvaserDll.canClose(this._kvaserHandle);
					// Resetting to -100 stops OpenChannel from closing this handle a second time.
					this._kvaserHandle = -100;
					base.isOnBus = false;
				}
			}
			catch (Exception)
			{

			}

		}

		public void FlushReceiveQueue()
		{
			lock (staticLockObj)
			{
				canStatus cst = MyImportedKvaserDll.canFlushReceiveQueue(this._kvaserHandle);
				if (cst != canStatus.canOK)
					throw new KvaserHWException("Error flushing, " + cst.ToString());
			}
		}


		public void SetBusParams(int Freqency,
			uint tseg1,
			uint tseg2,
			uint sjw,
			uint noSamp,
			uint syncmode)
		{
			lock (staticLockObj)
			{
				canStatus cst = MyImportedKvaserDll.canSetBusParams(this._kvaserHandle, Freqency, tseg1, tseg2, sjw, noSamp, syncmode);

				if (cst != canStatus.canOK)
					throw new KvaserHWException("Error Setting busparams, " + cst.ToString());
			}
		}

		public void SetBusOutputControl()
		{
			lock (staticLockObj)
			{
				canStatus cst;
				// The output control uses 1 when base.isSilent is set and 4 otherwise.
				if (base.isSilent)
					cst = MyImportedKvaserDll.canSetBusOutputControl(this._kvaserHandle, 1u);
				else
					cst = MyImportedKvaserDll.canSetBusOutputControl(this._kvaserHandle, 4u);
				if (cst != canStatus.canOK)
					throw new KvaserHWException("Error settings BusOutputControl, " + cst.ToString());
			}
		}

		void SetUpBus()
		{

			this.SetBusOutputControl();
			uint tseg1 = 0, tseg2 = 0, sjw = 0;

			try
			{
				uint noSamp = 0;
				// SamplePoint and Bitrate come from the base class; the calculated values go
				// straight to the driver.
				this.CalculateBusParams(this.SamplePoint, this.Bitrate, ref tseg1, ref tseg2, ref noSamp, ref sjw);
				this.SetBusParams((int)this.Bitrate, tseg1, tseg2, sjw, noSamp, 0);
			}
			catch (KvaserHWException)
			{
				// If the calculated parameters are rejected, a retry uses fixed values 0, 0, 1, 1;
				// an error here is not caught and leaves OpenChannel.
				this.SetBusParams((int)this.Bitrate, 0, 0, 1, 1, 0);
			}
		}

		private string[] possibleBitRates = new String[] { "1000000","800000","500000","250000","125000","100000","83333","50000","20000","10000","5000"};


		public override String[] PossibleBitrates
		{
			get
			{
				return possibleBitRates;
			}
		}

		public override Boolean SupportsCanFD
		{
			get { return false; }
		}

		public override String[] PossibleCanFdNominalBitrates
		{
			get { return new String[0]; }
		}

		public override String[] PossibleCanFdDataBitrates
		{
			get { return new String[0]; }
		}
		/// <summary>
		/// Each entry of possibleBitRates has its own list of sample points, written with a comma
		/// as the decimal separator; any other string returns { "0" }.
		/// </summary>
		public override String[] GetPossibleSamplingPoints(String BitRateString)
		{
			String[] spts=null;
			if (BitRateString == "1000000")
			{
				spts = new String[] { "75", "62,5" };
			}
			else if (BitRateString == "800000")
			{
				spts = new String[] { "80", "60" };
			}
			else if (BitRateString == "500000")
			{
				spts = new String[] { "87,5", "62,5" };
			}
			else if (BitRateString == "250000")
			{
				spts = new String[] { "87,5", "62,5" };
			}
			else if (BitRateString == "125000")
			{
				spts = new String[] { "87,5", "62,5" };
			}
			else if (BitRateString == "100000")
			{
				spts = new String[] { "87,5", "62,5" };
			}
			else if (BitRateString == "83333")
			{
				spts = new String[] { "75" };
			}
			else if (BitRateString == "50000")
			{
				spts = new String[] { "87,5", "62,5" };
			}
			else if (BitRateString == "20000")
			{
				spts = new String[] { "87,5", "62,5" };
			}
			else if (BitRateString == "10000")
			{
				spts = new String[] { "87,5", "62,5" };
			}
			else if (BitRateString == "5000")
			{
				spts = new String[] { "68" };
			}
			else
			{
				spts = new String[] { "0" };
			}
			return spts;
		}

		uint uiprevChipStateFlags;

		/// <summary>
		/// 0xff differs from any status in its low nibble unless all four bits are set, so the next
		/// read nearly always raises a chip-state event.
		/// </summary>
		public override void RequireChipStateEvent()
		{
			//Set all bits to different flag, to force an update

			this.uiprevChipStateFlags = 0xff;
		}

		/// <summary>
		/// Mapping between a bitrate and the driver's speed value: some rates map to negative
		/// codes, the others to their plain number. The two overloads are inverses, and unknown
		/// input throws ApplicationException.
		/// </summary>
		public String GetKvaserSpeedConstraint(Int32 iCANBaud)
		{
			if (iCANBaud == -1) return "1000000";
			if (iCANBaud == -2) return "500000";
			if (iCANBaud == 800000) return "800000";
			if (iCANBaud == -3) return "250000";
			if (iCANBaud == -4) return "125000";
			if (iCANBaud == -5) return "100000";
			if (iCANBaud == -6) return "62000";
			if (iCANBaud == -7) return "50000";
			if (iCANBaud == -8) return "83333";
			if (iCANBaud == 20000) return "20000";
			if (iCANBaud == 10000) return "10000";
			if (iCANBaud == 5000) return "5000";

			throw new ApplicationException("Unsupported bus speed!");
		}

		public Int32 GetKvaserSpeedConstraint(String TextIn)
		{

			if (TextIn == "1000000") return -1;

			if (TextIn == "800000") return 800000;

			if (TextIn == "500000") return -2;

			if (TextIn == "250000") return -3;

			if (TextIn == "125000") return -4;

			if (TextIn == "100000") return -5;

			if (TextIn == "62000") return -6;

			if (TextIn == "50000") return -7;

			if (TextIn == "83333") return -8;

			if (TextIn == "20000") return 20000;

			if (TextIn == "10000") return 10000;

			if (TextIn == "5000") return 5000;

			throw new ApplicationException("Not supported bus speed!");
		}

		#region IDisposable Members
		private bool _disposed;

		protected override void Dispose(bool disposing)
		{
			Trace.WriteLine("KvaserDevice::Dispose(" + disposing.ToString() + ")");
			// Repeated calls only write the trace line, so Close and base.Dispose run once.
			if (_disposed) return;
			Close();
			_disposed = true;
			base.Dispose(disposing);
		}

		public override int ThreadsRunning
		{
			get
			{
				return m_threadsRunning;
			}
		}
		#endregion
	}


}
