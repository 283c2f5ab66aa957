/*
 * Wraps one PCAN-Basic channel as a CANLib device. A device is built either from a live channel
 * handle, usually by PeakDriver's enumeration, or as an unplugged placeholder from a stored serial
 * number and name; CheckPluggedIn later matches it against the enumerated devices and adopts their
 * handle. GoOnBus initializes the channel at the chosen bitrate and starts the transmit stopwatch.
 * StartListening runs a background thread that waits on a driver-signalled event and drains the
 * receive queue. Both sent and received frames reach listeners through CanMessageEvent, and
 * GoOffBus and Close undo this setup, with Close also stopping the thread and ignoring failures.
 */
using CANLib;
using Peak.Can.Basic;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Management;
using System.Threading;
using System.Windows.Forms;


namespace PeakCANLib
{
    public class PeakDevice : CANLib.IDevice
    {
        // Windows messages:
        public const int WM__CANLIB = (0x400 + 4002);

        public const Int32 canVERSION_CANLIB32_VERSION = 0;
        public const Int32 canVERSION_CANLIB32_PRODVER = 1;
        public const Int32 canOBJBUF_TYPE_AUTO_RESPONSE = 1;
        public const Int32 canOBJBUF_TYPE_PERIODIC_TX = 2;
        public const Int32 canOBJBUF_AUTO_RESPONSE_RTR_ONLY = 1;

        /// <summary>
        /// Handed to the driver as its receive event in CANReadThreadFunc so the driver signals it
        /// when frames arrive; StopListening and Close also set it to wake the thread so it sees
        /// the cleared run flag.
        /// </summary>
        private AutoResetEvent _receiveEvent;
        private bool _disposed = false;

        /// <summary>
        /// PCAN-Basic channel handle passed to every driver call; a device built from a serial
        /// number keeps the default value until CheckPluggedIn copies the handle of a matching
        /// enumerated device.
        /// </summary>
        private byte _handle;
        private bool _isPluggedIn;

        private Thread _receiveThread;
        private bool _receiveThreadRun;
        /// <summary>
        /// Counts read threads currently inside CANReadThreadFunc: incremented on entry,
        /// decremented in its finally block, and reported through ThreadsRunning.
        /// </summary>
        private int m_threadsRunning = 0;

        /// <summary>
        /// Each entry is one of the exact strings GetPeakSpeedConstraint(string) accepts, so any
        /// bitrate picked from this list converts to a driver baud-rate value.
        /// </summary>
        private string[] _possibleBitRates = { "1000000", "800000", "500000", "250000", "125000", "100000", "83333", "50000", "20000", "10000", "5000" };

        public override event CANChipStateChangeDelegate onCANChipStateChange;

        private void InitializeCommonData()
        {
            this._receiveEvent = new AutoResetEvent(false);
            isOnBus = false;
        }

        /// <summary>
        /// Supplies transmit timestamps in seconds since GoOnBus; GoOffBus and Close reset it, so
        /// the next session's Tx times start again at zero.
        /// </summary>
        Stopwatch txStopWatch = new Stopwatch(); //starts when device goes on bus

        /// <summary>
        /// Creates a new Pcandevice with the given handle
        /// </summary>
        /// <param name="handle">PCAN Device Handle</param>
        public PeakDevice(byte handle, int ChannelNumber)
        {
            this.InitializeCommonData();

            this._handle = handle;
            // The name carries the enumeration index, so channels found at positions 0 and 1
            // become "PeakDevice (Channel 0)" and "PeakDevice (Channel 1)".
            this.Name = nameof(PeakDevice) + " (Channel " + ChannelNumber + ")";
            // The value comes from this computer's CPU and drive C rather than from the channel,
            // so every device built on the same machine gets the same serial number.
            this.SerialNumber = HardwareSerialNumber;
            this._isPluggedIn = true;
        }

        /// <summary>
        /// Creates a Pcandevice object that is not plugged in
        /// </summary>
        /// <param name="SerialNumber">The device's Serial Number</param>
        /// <param name="Name">The device's name</param>
        public PeakDevice(string SerialNumber, string Name)
        {
            this.InitializeCommonData();

            this.SerialNumber = SerialNumber;
            this.Name = Name;
            this._isPluggedIn = false;
        }


        public string HardwareSerialNumber
        {
            get
            {
                // Queries WMI again on every read, always for drive C.
                return getUniqueID(@"C");
            }
        }

        public byte Handle
        {
            get
            {
                return this._handle;
            }
            set
            {
                this._handle = value;
            }
        }

        public override bool isPluggedIn
        {
            get
            {
                return this._isPluggedIn;
            }
        }

        #region Check controller plugged in




        public override void CheckPluggedIn()
        {
            List<IDevice> PluggedInDevices = PeakDriver.Instance.getDeviceList();

            // Starts from unplugged so a device that is no longer enumerated ends up absent; a
            // match found below sets it back to true and takes over the live handle, which can
            // differ from the one stored earlier.
            this._isPluggedIn = false;
            foreach (IDevice dev in PluggedInDevices)
            {
                if (dev.Equals(this))
                {
                    PeakDevice peakDev = (PeakDevice)dev;
                    this._isPluggedIn = true;
                    this._handle = peakDev._handle;
                }
            }

        }
        #endregion

        public override bool HasWarnings
        {
            get
            {
                return false;
            }
        }
        public override string Warnings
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
                // Silent mode is reported for any handle other than PCAN_NONEBUS; GoOnBus applies
                // it through the listen-only parameter.
                if (this.Handle != PCANBasic.PCAN_NONEBUS)
                    return true;
                else
                    return false;
            }
        }






        public override string[] PossibleBitrates
        {
            get { return _possibleBitRates; }
        }

        public override bool SupportsCanFD
        { get { return false; } }

        public override string[] PossibleCanFdNominalBitrates
        { get { return new string[0]; } }

        public override string[] PossibleCanFdDataBitrates
        { get { return new string[0]; } }

        public override string[] GetPossibleSamplingPoints(string BitRateString)
        {
            // The same sampling point is returned for every bitrate string, including ones not in
            // the bitrate list.
            return new string[] { "87,5" };
        }

        public override event NewCanMsgDelegate CanMessageEvent;

        public override event DeviceUnplugged onDeviceUnplugged;

        public override event ForceCANtraceToGoOffBus forceCANtraceToGoOffBusHandle;

        public override void SendCan(CanMessageData msg)
        {
            TPCANMsg theMsg;
            if (msg.isExtended)
            {
                theMsg.MSGTYPE = TPCANMessageType.PCAN_MESSAGE_EXTENDED;
            }
            else
            {
                theMsg.MSGTYPE = TPCANMessageType.PCAN_MESSAGE_STANDARD;
            }

            if (msg.isRemoteFrame)
            {
                theMsg.MSGTYPE |= TPCANMessageType.PCAN_MESSAGE_RTR;
            }

            // Convert.ToByte throws OverflowException for a Dlc above 255; values from 9 to 255
            // are passed to the driver unchanged.
            theMsg.LEN = Convert.ToByte(msg.Dlc);
            // The 29-bit identifier field is used for both frame types; the message type set above
            // decides whether it is sent as standard or extended.
            theMsg.ID = msg.CanId_29bit;
            theMsg.DATA = msg.CanData;
            // The frame is stamped before the write, so its time is seconds since GoOnBus; for
            // example, a send 2.5 s after going on bus gets Time 2.5.
            TimeSpan itsTime = txStopWatch.Elapsed;
            msg.Time = itsTime.TotalSeconds; 
            msg.TXRX = "Tx";
            var result = PCANBasic.Write(this._handle, ref theMsg);
            // A queue-empty status counts as success along with OK; on success the sent frame is
            // raised through CanMessageEvent so listeners see Tx frames alongside received ones,
            // and any other status throws PeakException naming the software channel and status.
            switch (result)
            {
                case TPCANStatus.PCAN_ERROR_OK:
                case TPCANStatus.PCAN_ERROR_QRCVEMPTY:
                    if (CanMessageEvent != null) CanMessageEvent(msg);
                    break;
                default:
                    throw new PeakException("Error sending message, ch:" + msg.SoftwareChannel + " " + result); ;
            }
        }



        public override void StopListening()
        {
            try
            {
                // The flag is cleared before the event is set, so the woken thread checks it and
                // leaves instead of reading again; Join waits at most 100 ms and its result is not
                // checked.
                this._receiveThreadRun = false;
                this._receiveEvent.Set();
                this._receiveThread.Join(100);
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
                // Each call creates a new thread; the run flag is set before Start so the loop in
                // CANReadThreadFunc does not exit on its first check.
                this._receiveThread = new Thread(CANReadThreadFunc);
                _receiveThread.Priority = ThreadPriority.AboveNormal;
                _receiveThread.Name = "Read thread for " + Name;
                this._receiveThreadRun = true;
                this._receiveThread.Start();
                Thread.Sleep(1);//make sure the thread has time to execute on both hyper-threading and multi core processors
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// Thread-Function for reading messages from the CAN bus
        /// </summary>
        public void CANReadThreadFunc()
        {
            try
            {
                m_threadsRunning++;

                // Hands the event's native handle to the driver, which then signals it when frames
                // arrive. The parameter holds 32 bits, which carry a Windows handle; a runtime whose
                // handles do not fit gets the low bits, and the wait below then times out and polls.
                UInt32 iBuffer = unchecked((UInt32)this._receiveEvent.SafeWaitHandle.DangerousGetHandle().ToInt64());
                TPCANStatus stsResult = PCANBasic.SetValue(this._handle, TPCANParameter.PCAN_RECEIVE_EVENT, ref iBuffer, sizeof(UInt32));
                // A failure here only shows a message box; the loop below still runs and, without
                // driver signals, reads once per 50 ms timeout.
                if (stsResult != TPCANStatus.PCAN_ERROR_OK)
                    MessageBox.Show("Error reading messages, " + stsResult);

                // While this mode is selected
                while (this._receiveThreadRun)
                {
                    // Waiting at most 50 ms means the queue is also polled when no signal arrives,
                    // and a cleared run flag is noticed within that time.
                    this._receiveEvent.WaitOne(50);
                    // The flag is checked again after waking because StopListening and Close set
                    // the event only to end the loop.
                    if (this._receiveThreadRun) ReadMessages();
                }


            }
            catch (PeakHWException)
            {
                // A PeakHWException ends the thread and is reported to listeners as an unplug.
                this.onDeviceUnplugged?.Invoke(this);
            }
            finally
            {
                // Clearing the flag here lets Close see that no thread is running, whichever way
                // the loop ended.
                this._receiveThreadRun = false;
                m_threadsRunning--;
            }
        }

        /// <summary>
        /// Function for reading CAN messages on USB devices
        /// </summary>
        internal void ReadMessages()
        {
            // One CanMessageData is reused for every frame in this pass: ProcessMessage fills it,
            // raises the event and then calls ClearData, so a handler that keeps the object sees
            // it cleared and refilled by later frames.
            CanMessageData canMessage = new CanMessageData();


            TPCANStatus stsResult;

            // We read at least one time the queue looking for messages.
            // If a message is found, we look again trying to find more.
            // If the queue is empty or an error occurr, we get out from
            // the dowhile statement.
            //
            do
            {
                stsResult = PCANBasic.Read(this._handle, out TPCANMsg CANMsg, out var CANTimeStamp);
                if (stsResult == TPCANStatus.PCAN_ERROR_OK)
                {
                    // We process the received message
                    ProcessMessage(CANMsg, CANTimeStamp, canMessage);
                }
                else
                {
                    // Bus-off is reported as an unplug and reading stops. An initialize error also
                    // ends the loop. Any other error also ends the loop.
                    if ((stsResult & TPCANStatus.PCAN_ERROR_BUSOFF) == TPCANStatus.PCAN_ERROR_BUSOFF)
                    {
                        // Returning ends only this read pass; the thread loop stays alive and
                        // reads again on its next wake.
                        this.onDeviceUnplugged?.Invoke(this);
                        return; //get out of Function
                    }
                    else if ((stsResult & TPCANStatus.PCAN_ERROR_INITIALIZE) == TPCANStatus.PCAN_ERROR_INITIALIZE)
                        break;


                }
            } while (stsResult == TPCANStatus.PCAN_ERROR_OK);
        }

        /// <summary>
        /// The driver timestamp is summed in microseconds, divided to milliseconds, and later to
        /// seconds. The first frame after GoOnBus sets timestampOffset so that its time equals
        /// wall-clock seconds since GoOnBus, and later frames keep their hardware spacing on that
        /// scale.
        /// </summary>
        private void ProcessMessage(TPCANMsg theMsg, TPCANTimestamp itsTimeStamp, CANLib.CanMessageData myData)
        {
            myData.CanId_32bit = theMsg.ID;
            // Example: micros 250, millis 5000, millis_overflow 0 give 5,000,250 µs, so Time is
            // 5000.25 ms here and 5.00025 s after the division below.
            Double timestamp = itsTimeStamp.micros + (1000 * itsTimeStamp.millis) +
                     (0xFFFFFFFFL * 1000 * itsTimeStamp.millis_overflow);
            myData.Time = Math.Round(timestamp / 1000, 6);
            myData.Dlc = (uint)(theMsg.LEN);

            if (resetTimestamp)
            {
                TimeSpan elapsedTime = DateTime.Now - resetTimestampTime;
                // Time is still in milliseconds, so dividing by 1000 gives seconds. Example: a
                // first frame at 5.00025 s arriving 0.2 s after GoOnBus gives an offset of
                // -4.80025 and a final time of 0.2 s; a frame 0.1 s later by the hardware clock
                // gets 0.3 s.
                timestampOffset = -(myData.Time / 1000) + elapsedTime.TotalSeconds;
                resetTimestamp = false;
            }

            // These flags are only ever set to true, never to false, so for a standard or data
            // frame their value comes from the reused object's prior state.
            if ((theMsg.MSGTYPE & TPCANMessageType.PCAN_MESSAGE_EXTENDED) == TPCANMessageType.PCAN_MESSAGE_EXTENDED) myData.isExtended = true;
            if ((theMsg.MSGTYPE & TPCANMessageType.PCAN_MESSAGE_RTR) == TPCANMessageType.PCAN_MESSAGE_RTR) myData.isRemoteFrame = true;
            //must be <=8
            if (myData.Dlc > 8) myData.Dlc = 8;
            theMsg.DATA.CopyTo(myData.CanData, 0);
            myData.Time /= 1000;
            myData.Time += timestampOffset;
            myData.TXRX = "Rx";
            // Taken from the base device so listeners can tell which channel a frame came from.
            myData.SoftwareChannel = base.SoftwareChannel;
            if (CanMessageEvent != null) CanMessageEvent(myData);
            myData.ClearData();

        }



        public override void OpenChannel()
        {
            // Only the plug-in flag is checked here; the channel itself is opened by Initialize in
            // GoOnBus.
            if (!this._isPluggedIn)
                throw new PeakHWException("Error opening channel because " + Name + " Serial No." + SerialNumber + " is not plugged in");
        }

        /// <summary>
        /// Set by GoOnBus and consumed by the first received frame, which computes timestampOffset
        /// from resetTimestampTime.
        /// </summary>
        private bool resetTimestamp = false;
        private DateTime resetTimestampTime;
        private double timestampOffset = 0;


        public override void GoOnBus()
        {

            // A second call while on bus returns early, so bitrate or silent-mode changes take
            // effect only after GoOffBus.
            if (isOnBus) return;

            // Recorded before initialization so the first received frame can measure wall-clock
            // time from this point.
            resetTimestamp = true;
            resetTimestampTime = DateTime.Now;

            long itsRealFreq = Stopwatch.Frequency;
            long itsNanoFreq = (1000 * 1000 * 1000) / itsRealFreq; //frequency resolution in nanoseconds
            // Starts or resumes the stopwatch used for Tx timestamps; GoOffBus resets it.
            txStopWatch.Start();

            TPCANStatus stsResult;

            uint iBuffer;
            iBuffer = PCANBasic.PCAN_PARAMETER_ON;

            // Listen-only is set before Initialize; when isSilent is false this parameter is left
            // untouched.
            if (isSilent)
            {
                stsResult = PCANBasic.SetValue(this._handle, TPCANParameter.PCAN_LISTEN_ONLY, ref iBuffer, sizeof(UInt32));
                if (stsResult != TPCANStatus.PCAN_ERROR_OK) throw new PeakHWException("Error Going on bus(Setting silent mode), " + stsResult);
            }

            
            PCANBasic.Reset(this._handle); //clear RX queue to make sure only new messages are parsed

            // The bitrate is converted through its string form, so a value outside the supported
            // list throws ApplicationException before isOnBus is set.
            stsResult = PCANBasic.Initialize(this._handle, GetPeakSpeedConstraint(this.Bitrate.ToString()));
            
            if (stsResult != TPCANStatus.PCAN_ERROR_OK) 
                throw new PeakHWException("Error Going on bus, " + stsResult); 
            isOnBus = true;
        
            
        }

        public override void GoOffBus()
        {
            if (!isOnBus) return;
            // If Uninitialize fails, the exception leaves isOnBus true and the stopwatch running.
            TPCANStatus stsResult = PCANBasic.Uninitialize(this._handle);
            if (stsResult != TPCANStatus.PCAN_ERROR_OK) throw new PeakHWException("Error Going off bus, " + stsResult);
            isOnBus = false;
            txStopWatch.Reset();
        }

        /// <summary>
        /// Each step sits in its own try block with failures ignored, so an error while stopping
        /// the thread does not keep the channel from being uninitialized.
        /// </summary>
        public override void Close()
        {
            try
            {
                if (this._receiveThreadRun)
                {
                    this._receiveThreadRun = false;
                    this._receiveEvent.Set();
                    this._receiveThread.Join(100);
                }

                if (txStopWatch.IsRunning)
                {
                    txStopWatch.Reset();
                }
            }
            catch (Exception)
            {
            }
            try
            {
                if (this._receiveThread != null)
                {
                    // Runs whenever a thread object exists, even after a successful Join above,
                    // and any exception it throws is ignored.
                    this._receiveThread.Abort();
                    this._receiveThread = null;
                }
            }
            catch (Exception)
            {
            }

            try
            {
                if (isOnBus)
                {
                    // Unlike GoOffBus, the status is ignored here and isOnBus is cleared
                    // regardless.
                    PCANBasic.Uninitialize(this._handle);
                    isOnBus = false;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Flushes the receive queue until it is empty.
        /// </summary>
        public void FlushReceiveQueue()
        {
            // Clears the queue with one driver call instead of reading frames out; any status
            // other than OK throws PeakHWException.
            TPCANStatus stsResult = PCANBasic.Reset(this._handle);
            if (stsResult != TPCANStatus.PCAN_ERROR_OK)
                throw new PeakHWException("Error flushing, " + stsResult);
        }


        public override void RequireChipStateEvent()
        {
        }

        /// <summary>
        ///  Returns the CPU's ID number.
        /// </summary>
        /// <returns>CPU ID</returns>
        private static string GetProcessorID()
        {
            string s = string.Empty;
            // With several processors the last one's ID is kept; a missing ID falls back to a
            // fixed text so getUniqueID still has characters to slice.
            foreach (var mo in new ManagementObjectSearcher("SELECT ProcessorId FROM Win32_Processor").Get())
            {
                s = (string)((ManagementObject)mo)["ProcessorId"];
            }

            if (s == null) s = @"Virtual Machine";
            return s;
        }

        /// <summary>
        /// Returns the serial number of a drive
        /// </summary>
        /// <param name="drive">"C"</param>
        /// <returns>Harddrive serial number</returns>
        private static string getVolumeSerial(string drive)
        {
            // Looks up the WMI logical disk whose device ID is the letter plus a colon, for
            // example "C:".
            ManagementObject disk = new ManagementObject("win32_logicaldisk.deviceid=\"" + drive + @":""");
            disk.Get();
            string volumeSerial = disk["VolumeSerialNumber"].ToString();
            disk.Dispose();

            return volumeSerial;
        }

        /// <summary>
        /// Returns an ID composed of parts of the CPU's ID and the serial number
        /// of the given drive (or of the first ready drive if none is given).
        /// </summary>
        /// <param name="drive">Drive string, i.e. "C" without :</param>
        /// <returns>The composed ID</returns>
        private string getUniqueID(string drive)
        {
            // An empty drive picks the root of the first ready drive, for example "D:\", which the
            // next check trims to "D".
            if (drive == string.Empty)
            {

                foreach (DriveInfo compDrive in DriveInfo.GetDrives())
                {

                    if (compDrive.IsReady)
                    {
                        drive = compDrive.RootDirectory.ToString();
                        break;
                    }
                }
            }

            if (drive.EndsWith(@":\"))
            {
                //C:\ -> C
                drive = drive.Substring(0, drive.Length - 2);
            }

            string volumeSerial;
            string cpuID;
            try
            {
                volumeSerial = getVolumeSerial(drive);
                cpuID = GetProcessorID();
            }
            catch (NotImplementedException)
            {
                // A runtime without WMI gives no ID.
                return string.Empty;
            }

            // For a 16-character CPU ID this joins the last three characters, then characters 1 to
            // 4 counted from zero, then the volume serial, then characters 4 to 7.
            string uniqueID = cpuID.Substring(13) + cpuID.Substring(1, 4) + volumeSerial + cpuID.Substring(4, 4);

            return uniqueID;
        }

        /// <summary>
        /// Converts a bitrate string from CANViewer to a Peak baud rate constaint
        /// </summary>
        /// <param name="TextIn">Bitrate string</param>
        /// <returns>TPCANBaudrate object (represents baud rate constraint)</returns>
        public TPCANBaudrate GetPeakSpeedConstraint(string TextIn)
        {
            // Only exact strings from the bitrate list match; any other text, including the same
            // number written with separators, throws ApplicationException.
            if (TextIn == "1000000")
                return TPCANBaudrate.PCAN_BAUD_1M;
            if (TextIn == "800000")
                return TPCANBaudrate.PCAN_BAUD_800K;
            if (TextIn == "500000")
                return TPCANBaudrate.PCAN_BAUD_500K;
            if (TextIn == "250000")
                return TPCANBaudrate.PCAN_BAUD_250K;
            if (TextIn == "125000")
                return TPCANBaudrate.PCAN_BAUD_125K;
            if (TextIn == "100000")
                return TPCANBaudrate.PCAN_BAUD_100K;
            if (TextIn == "83333")
                return TPCANBaudrate.PCAN_BAUD_83K;
            if (TextIn == "50000")
                return TPCANBaudrate.PCAN_BAUD_50K;
            if (TextIn == "20000")
                return TPCANBaudrate.PCAN_BAUD_20K;
            if (TextIn == "10000")
                return TPCANBaudrate.PCAN_BAUD_10K;
            if (TextIn == "5000")
                return TPCANBaudrate.PCAN_BAUD_5K;

            throw new System.ApplicationException
               ("Not supported bus speed!");
        }

        /// <summary>
        /// Returns the bitrate string for a given Peak baud rate constraint value
        /// </summary>
        /// <param name="iCANBaud">Peak baud rate constraint value</param>
        /// <returns>Bitrate string</returns>
        public string GetPeakSpeedConstraint(Int32 iCANBaud)
        {
            // Only the low 16 bits of the argument are compared, and values not listed throw
            // ApplicationException.
            switch ((ushort)iCANBaud)
            {
                case 20:
                    return "1000000";
                case 22:
                    return "800000";
                case 28:
                    return "500000";
                case 284:
                    return "250000";
                case 796:
                    return "125000";
                case 17199:
                    return "100000";
                case 19220:
                    return "83333";
                case 18223:
                    return "50000";
                case 21295:
                    return "20000";
                case 26415:
                    return "10000";
                case 32639:
                    return "5000";
            }

            throw new System.ApplicationException
               ("Unsupported bus speed!");
        }


        #region IDisposable Members

        /// <summary>
        /// Close runs only on the first call, whatever the disposing flag; later calls only write
        /// the trace line.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            Trace.WriteLine("PeakDevice::Dispose(" + disposing + ")");

            // Check to see if Dispose has already been called.
            if (!this._disposed)
            {
                Close();

                this._disposed = true;

                // Call base class implementation.
                base.Dispose(disposing);
            }
        }

        #endregion

        public override int ThreadsRunning
        {
            get
            {
                return m_threadsRunning;
            }
        }
    }
}
