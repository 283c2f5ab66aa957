using System;
using System.Text;
using System.Diagnostics;
using System.Threading;
using CANLib;

namespace CastorUSBLib
{
	/// <summary>
	/// Wraps one driver channel. _handle refers to an open channel only between a successful
	/// OpenChannel and Close.
	/// </summary>
	public class CastorUSBDevice : IDevice
	{
		private bool _isPluggedIn;
		// Defines for the EventHandle of Receive event
		public const int WM__CANLIB = 17378;

		// This is the index of a 32-bit integer in the MSVC version
		public const int canVERSION_CANLIB32_VERSION = 0;
		// This is the index of a 16-bit integer in the MSVC version
		public const int canVERSION_CANLIB32_PRODVER = 1;

		// Values for the object buffers
		public const int canOBJBUF_TYPE_AUTO_RESPONSE = 1;
		public const int canOBJBUF_TYPE_PERIODIC_TX = 2;

		// Object buffer auto-response flags
		public const int canOBJBUF_AUTO_RESPONSE_RTR_ONLY = 1;

		// To track whether we have called Dispose already
		private bool _disposed = false;

        private Boolean _receiveThreadRun;
        private Thread _receiveThread;

        private Int32 m_threadsRunning;

		/// <summary>
		/// -100 marks "no open channel"; Close resets the handle to this value.
		/// </summary>
		private int _handle = -100;
		private int _driverChannel = -1;

		/// <summary>
		/// Every entry must be accepted by GetCastorUSBSpeedConstraint(string), otherwise
		/// OpenChannel throws ApplicationException.
		/// </summary>
		private string[] _possibleBitRates = {"1000000", "500000", "250000", "125000", "50000"};

		public CastorUSBDevice(int ChannelNumber)
		{
			StringBuilder Description = new StringBuilder(1024);
			MyImportedCastorUSBDll.canGetDescription(ChannelNumber, Description);

			// Build a string of the resulting descriptor
			Name =  Description.ToString()+" (Channel "+ChannelNumber+")";
			// Must be set before the next line, because HardwareSerialNumber queries the driver by
			// this channel number.
			_driverChannel = ChannelNumber;
			SerialNumber = HardwareSerialNumber;
			_isPluggedIn = true;
			isOnBus = false;
		}

		// This constructor is a placeholder for a device that is not plugged in.
		public CastorUSBDevice(String SerialNumber, String Name)
		{
			// _driverChannel stays -1 until CheckPluggedIn finds a matching listed device.
			this.SerialNumber = SerialNumber;
			this.Name = Name;
			_isPluggedIn = false;
			isOnBus = false;
		}

		/// <summary>
		/// Asks the driver on every read and never returns an empty string.
		/// </summary>
		public String HardwareSerialNumber
		{
			get
			{
				int j;
				string Serial;

				byte[] temp;
				temp = new byte[256];

				//Get the data from the driver
				MyImportedCastorUSBDll.canGetSerialNumber( _driverChannel, temp, 255);

				//To string and remove rubbish
				Serial = System.Text.Encoding.ASCII.GetString(temp);

				//Only accept up to NULL
				j = Serial.IndexOf("\0");
				// Cuts from the first NUL to the end of the 256-character string, e.g. "1234\0…"
				// gives j=4, removes 252 and leaves "1234".
				Serial = Serial.Remove(j, 256-j);

				if(Serial == "")
				{
					// An empty serial becomes "0" so callers always get a value.
					Serial = "0";
				}
				
				return Serial;
			}
		} // end HardwareSerialNumber


		public override bool isPluggedIn
		{
			get
			{
				return _isPluggedIn;
			}
		}

		/// <summary>checks if the device is connected
		///</summary>
		public override void CheckPluggedIn()
		{
			// Starts false, so a device missing from the list, or a missing driver DLL, leaves it
			// unplugged.
			_isPluggedIn = false;
			
			try
			{
				foreach (IDevice device in CastorUSBDriver.Instance.getDeviceList())
				{
					if (device.Equals(this))
					{
						// IDevice device is the same as 'this'
						// Take over its channel number
						CastorUSBDevice castUsb = (CastorUSBDevice)device;
						_isPluggedIn = true;
						// Adopts the channel index from the current list so OpenChannel uses the
						// index the driver now reports.
						_driverChannel = castUsb._driverChannel;
					}
				}
			}
			catch (DllNotFoundException)
			{
			}
		} // end CheckPluggedIn

		public override bool HasWarnings
		{
			get
			{
				return false;
			}
		}
		
		public override String Warnings
		{
			get 
			{ 
				return "";
			}
		}

		public override bool SupportsSilentMode
		{
			get
			{
				return true;
			}
		}

		// This is the event that will be fired on a receive message...
		public override event NewCanMsgDelegate CanMessageEvent;

        public override event DeviceUnplugged onDeviceUnplugged;

		public override event CANChipStateChangeDelegate onCANChipStateChange;
		public override event ForceCANtraceToGoOffBus forceCANtraceToGoOffBusHandle;

		public override String[] PossibleBitrates
		{
			get { return _possibleBitRates; }
		}

		public override bool SupportsCanFD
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

		public override String[] GetPossibleSamplingPoints(String BitRateString)
		{
			// One fixed sampling point, whatever bit rate is asked for.
			return new String[]{"87,5"};
		}

		public override void RequireChipStateEvent()
		{
			// Not used by this device.
		}


		
		/// <summary>perform sending CAN message
		///</summary>
		public override void SendCan(CanMessageData msg)
		{
			// Exactly one of the standard or extended flags is set; RTR is ORed on top.
			uint flag = 0;

			if (msg.isExtended) 
			{
				flag = CastorMSG.canMSG_EXTENDED_IDENTIFIER_FLG;  /* Extended message = 29 bit identifier       */
			}
			else
			{
				flag = CastorMSG.canMSG_STANDARD_IDENTIFIER_FLG;  /* Standard message = 11 bit identifier       */
			}

			if (msg.isRemoteFrame) 
			{
				flag = flag | CastorMSG.canMSG_RTR_FLG;         /* RTR bit, if the frame should be a RTR frame */
			}

			// Any status other than OK throws, with the software channel and status in the
			// message.
			canStatus status = MyImportedCastorUSBDll.canWrite(_handle,  (int)msg.CanId_29bit, msg.CanData, msg.Dlc, flag);

			if(status != canStatus.castorOK)
			{
				throw new CastorUSBException("Error sending message, ch:"+msg.SoftwareChannel+" "+status);
			}
		}

		/// <summary>Used by the Silent mode, channel open, and the acknowledge mode
		///</summary>
		public void canIoCtl(uint func, ref uint val)
		{
            // The buffer length is always passed as 1.
            var status = MyImportedCastorUSBDll.canIoCtl(_handle, (int) func, ref val, 1);
			
			if(status != canStatus.castorOK)
			{
				throw new CastorUSBHWException("Error canIOCtrl, "+status);
			}
		}

		public override void StopListening()
		{
			try
			{
				_receiveThreadRun = false;
				// Waits at most 100 ms; ReadLoop sees the cleared flag after its current wait of
				// up to 50 ms ends.
				_receiveThread.Join(100);
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>Starts a new thread that listens for data from the CAN hardware
		///</summary>
		public override void StartListening()
		{
			try
			{
				_receiveThread = new Thread(new ThreadStart(ReadLoop));
				_receiveThread.Priority = ThreadPriority.AboveNormal;
				_receiveThread.Name = "Read thread for " + Name;
				// Must be true before Start, or the loop test in ReadLoop could end the thread at
				// once.
				_receiveThreadRun = true;
				_receiveThread.Start();      
				Thread.Sleep(1);
			}
			catch (System.Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>loop that handles the receive events from the interface
		///</summary>
		public void ReadLoop()
		{
			try
			{
	            m_threadsRunning++;
				// One object is reused for every frame and cleared after each event, so handlers
				// that keep it will see it cleared.
				CanMessageData RxCanMsg = new CanMessageData();
				canStatus status;
				int i = 0;
				int id = 0;
				uint flag = 0, dlc = 0;
				UInt64 TimeUS = 0;
			  			
				byte[] CastorUSBBuffer = new byte[41];
				status = canStatus.castorERR__RESERVED;

				while(_receiveThreadRun)
				{
					// The 50 ms timeout lets the loop recheck _receiveThreadRun regularly even on
					// a silent bus.
					status = MyImportedCastorUSBDll.canReadWait(_handle, out id, CastorUSBBuffer, out dlc, out flag, out TimeUS, 50);

					// A frame read after stopping is dropped rather than reported.
					if(!_receiveThreadRun) break;

					// Timeouts just loop again. Statuses not listed below are ignored.
					if(status != canStatus.castorERR_TIMEOUT)
					{
						// These three errors end the loop through the catch below, which reports
						// the device as unplugged.
						if(status == canStatus.castorERR_INVHANDLE)
						{
							throw new CastorUSBHWException("Hardware error!");
						}
						else if(status == canStatus.castorERR_HARDWARE)
						{
							throw new CastorUSBHWException("Hardware error!");
						}
						else if(status == canStatus.castorERR_INTERNAL)
						{
							throw new CastorUSBHWException("Hardware error!");
						}
						else if(status == canStatus.castorOK )
						{
							RxCanMsg.CanId_32bit = (uint)id;
							RxCanMsg.Time = TimeUS;
							RxCanMsg.Dlc = (uint)dlc;
						
							if ((flag & CastorMSG.canMSG_EXTENDED_IDENTIFIER_FLG) > 0)
							{
								RxCanMsg.isExtended = true;
							}

							if ((flag & CastorMSG.canMSG_RTR_FLG) > 0)
							{
								RxCanMsg.isRemoteFrame = true;
							}
					
							//This seems to be a common mismatch
							if( RxCanMsg.Dlc > 8 )
							{
								// Capped at 8 so the copy loop reads no more than a classic CAN
								// payload from the 41-byte buffer.
								RxCanMsg.Dlc = 8;
							}
						
							for( i = 0; i < RxCanMsg.Dlc;i++)
							{
								RxCanMsg.CanData[i] += CastorUSBBuffer[i];
							}
				
							// Convert the time stamp to seconds
							if(MyImportedCastorUSBDll.canGetVersion() >= 0x00020000)
							{
								// Microseconds to seconds, e.g. 1500000 becomes 1.5.
								RxCanMsg.Time /= 1000000.0;
							}
							else
							{
								RxCanMsg.Time /= 1000000.0;
							}
				
							// Frames echoed back from our own sends carry this flag because
							// OpenChannel enables TX acknowledge.
							if((flag & CastorMSG.canMSG_TX_ACKNOWLEDGE_FLG) > 0)
							{
								RxCanMsg.TXRX = "Tx";
							}
							else
							{
								RxCanMsg.TXRX = "Rx";
							}
				
							RxCanMsg.SoftwareChannel = SoftwareChannel;
				
							if (CanMessageEvent != null)
							{
								CanMessageEvent(RxCanMsg);
							}

							RxCanMsg.ClearData();
						}
					}
				}
				return;
			}
			catch(CastorUSBHWException)
			{
				//Thread finish with exception; invoke unplug.
                onDeviceUnplugged?.Invoke(this);
				return;
			}
            finally
            {
                // Runs on every exit, so Close skips its Join and the running count drops again.
                _receiveThreadRun = false;
                m_threadsRunning--;
            }
		}

		/// <summary>
		/// Order matters: open the handle, then set the bit rate, then silent mode, TX acknowledge
		/// and timer scale. Any failure throws and leaves the handle as the driver set it.
		/// </summary>
		public override void OpenChannel()
		{
			canStatus status;

			uint val = 1;

			if(!_isPluggedIn)
			{
				throw new CastorUSBHWException("Error opening channel because " + Name + " Serial No." + SerialNumber + " is not plugged in");
			}
			
			// Going off bus keeps the handle, so the one of the last time on bus is closed before
			// a new one is opened.
			if(_handle >= 0)
			{
				MyImportedCastorUSBDll.canClose(_handle);
			}
			status = MyImportedCastorUSBDll.canOpenChannel(_driverChannel, ref _handle);

			if(status != canStatus.castorOK)
			{
				System.Console.WriteLine("\n Error opening Channel : Name: " + Name + " Serial No." + SerialNumber);
				throw new CastorUSBHWException("Error opening Channel, "+status);
			}

			//To avoid Exceptions; quit here if we did not get a valid handle.
			if(_handle < 0)
			{
				System.Console.WriteLine("\n Error opening Channel : Name: " + Name + " Serial No." + SerialNumber);
				// The negative handle is cast to canStatus only to name it in the message.
				throw new CastorUSBException("Error opening Channel, " + (canStatus)_handle);
			}
			
			//The bit rate must be assigned after opening the handle.
			status = MyImportedCastorUSBDll.canSetBitRate(_handle, GetCastorUSBSpeedConstraint(Bitrate.ToString()));

			if(status != canStatus.castorOK)
			{
				throw new CastorUSBHWException("Error Set BitRate, "+status);
			}

			// Set SilentMode    
			if(isSilent)
			{
				canIoCtl (CastorIOCTL.canDRIVER_SILENT, ref val);
			}

			//Acknowledge sent messages
			val = 1;
			canIoCtl(CastorIOCTL.canIOCTL_SET_TXACK, ref val);

			//Set the timer scale
			uint val2 = 1;
			// ReadLoop treats received timestamps as microseconds.
			canIoCtl(CastorIOCTL.canIOCTL_SET_TIMER_SCALE, ref val2);
		}

		public override void GoOnBus()
		{
			// Repeated calls are no-ops. isOnBus changes only after the driver reports OK.
			if(isOnBus)
			{
				return;
			}

			canStatus status = MyImportedCastorUSBDll.canBusOn(_handle);

			if(status != canStatus.castorOK)
			{
				throw new CastorUSBHWException("Error going On Bus, "+status);
			}
			isOnBus = true;
		}

		public override void GoOffBus()
		{
			if(!isOnBus)
			{
				return;
			}

			canStatus status = MyImportedCastorUSBDll.canBusOff(_handle);

			if(status != canStatus.castorOK)
			{
				throw new CastorUSBHWException("Error going Off Bus, "+status);
			}
			isOnBus = false;
		}


		/// <summary>Close the Castor USB channel thread
		///</summary>
		public override void Close()
		{
			
			// Stop the data collecting thread
			try
			{ 
				if(_receiveThreadRun)
				{
					_receiveThreadRun = false;
					_receiveThread.Join(100);
				}
			} 
			catch(Exception){ }
			
			try
			{
				if (_receiveThread != null)
				{
					// Abort handles a thread still running after the 100 ms Join.
					_receiveThread.Abort();
					_receiveThread = null;
				}
			} 
			catch(Exception){ }
			
			try
			{
				MyImportedCastorUSBDll.canClose(_handle);
				// Reached only if canClose does not throw; its returned status is ignored.
				_handle = -100;
				isOnBus = false;
			}
			catch (Exception){}
		} // end CloseChannel

		public void FlushReceiveQueue()
		{
			canStatus status = MyImportedCastorUSBDll.canFlushReceiveQueue(_handle);

			if(status != canStatus.castorOK)
			{
				throw new CastorUSBHWException("Error flushing, "+status);
			}
		}

		/// <summary>
		/// Only the strings in _possibleBitRates are accepted; anything else throws
		/// ApplicationException.
		/// </summary>
		public int GetCastorUSBSpeedConstraint(string TextIn)
		{
			if (TextIn == "1000000") return CastorUSBBaud.BAUD_1M;
			else if (TextIn == "500000")     return CastorUSBBaud.BAUD_500K;
			else if (TextIn == "250000")     return CastorUSBBaud.BAUD_250K;
			else if (TextIn == "125000")     return CastorUSBBaud.BAUD_125K;
			else if (TextIn == "50000")      return CastorUSBBaud.BAUD_50K;
			else throw new ApplicationException("Unsupported bus speed!");          
		}

		/// <summary>
		/// Inverse of the string overload; unknown codes throw.
		/// </summary>
		public string GetCastorUSBSpeedConstraint(int iCANBaud)
		{
			if      (iCANBaud == CastorUSBBaud.BAUD_1M)  return "1000000";
			else if (iCANBaud == CastorUSBBaud.BAUD_500K) return "500000";
			else if (iCANBaud == CastorUSBBaud.BAUD_250K) return "250000";
			else if (iCANBaud == CastorUSBBaud.BAUD_125K) return "125000";
			else if (iCANBaud == CastorUSBBaud.BAUD_50K)  return "50000";
			else                                       throw new ApplicationException("Unsupported bus speed!");
		} // Reverse to "1000000" etc. 


		#region IDisposable Members

		/// <summary>when the interface is closed, release all resources
		///</summary>
		protected override void Dispose(bool disposing) 
		{
			Trace.WriteLine("CastorUSBDevice::Dispose(" + disposing + ")");
			
			// Check to see if Dispose has already been called.
			if(!this._disposed)
			{
				// The _disposed guard makes repeated Dispose calls close the channel only once.
				Close();
				// Note disposing has been done.
				_disposed = true;

				// Call the superclass.
				base.Dispose(disposing);
			}
		} // end Dispose
		#endregion

		public override Int32 ThreadsRunning
		{
			// Number of ReadLoop calls currently active.
			get {return m_threadsRunning;}
		}
	} // end class CastorUSBDevice
} // end namespace CastorUSBLib
