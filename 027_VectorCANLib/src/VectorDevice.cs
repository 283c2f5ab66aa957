/*
 * Wraps one channel of the Vector XL driver as an IDevice: it configures the channel, puts it on
 * and off the bus, sends frames, and turns received driver events into CanMessageData and
 * chip-state events. The intended order is OpenChannel (open the port, set the output mode and bit
 * timing), then GoOnBus (activate the channel and register the notification handle), then
 * StartListening. StartListening starts a read thread that waits on that handle and a thread that
 * requests the chip state every 50 ms. Opening, activating, configuring, closing and transmitting
 * share one static lock across all instances. A VectorHWException in either thread is reported
 * through onDeviceUnplugged, and Close or Dispose stops the threads and releases the port.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using CANLib;
using System.Threading;
using vxlapi_NET;
using System.Diagnostics;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Security.Permissions;
namespace VectorCANLib
{
    public class VectorDevice : IDevice
    {

        /// <summary>
        /// Win32 wait that ReadLoop uses to block for up to 50 ms on _eventHandle; the int it
        /// returns is cast to WaitResults.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern int WaitForSingleObject(int handle, int timeOut);
        /// <summary>
        /// Overwritten every time SupportsSilentMode is read, so it holds the driver version from
        /// the last such read.
        /// </summary>
        public uint dllVersion;
        public override event CANChipStateChangeDelegate onCANChipStateChange;

        private enum WaitResults { WAIT_OBJECT_0 = 0, WAIT_ABANDONED = 0x00000080, WAIT_TIMEOUT = 0x00000102, INFINITE = 0xFFFF, WAIT_FAILED = unchecked((int)0xFFFFFFFF) };
        XLClass.xl_channel_config _vectorChannelConfig = new XLClass.xl_channel_config();
        /// <summary>
        /// A negative value means no port is open. OpenChannel closes the previous port only when
        /// this is 0 or more, and Close sets it back to -100.
        /// </summary>
        int _vectorPortHandle = -100;//Port handle
        /// <summary>
        /// XL_SetNotification fills this in during GoOnBus, and ReadLoop waits on it.
        /// </summary>
        int _eventHandle = -1;
        private XLDriver _vectorDriver;
        private int _vectorAppChannel;
        private bool _isPluggedIn;

        private Thread _requestCANChipStatusThread;
        private Thread _receiveThread;
        private bool _receiveThreadRun;
        private bool _requestCANChipStatusThreadRun;
        /// <summary>
        /// Static, so driver calls made under it are serialised across every VectorDevice instance,
        /// not just this one.
        /// </summary>
        static private object staticLockObj = new object();
        /// <summary>
        /// Last bus status passed to onCANChipStateChange. Setting it to 0xFF makes the next
        /// XL_CHIP_STATE event be reported even if its status did not change.
        /// </summary>
        private byte oldChipState;
        private bool _disposed = false;
        /// <summary>
        /// Only ReadLoop changes this counter: it increments on entry and decrements in its finally
        /// block.
        /// </summary>
        private int m_threadsRunning;

        /// <summary>
        /// Bitrates in bit/s as strings; GetPossibleSamplingPoints matches these exact strings.
        /// </summary>
        string[] possibleBitRates = { "1000000", "800000", "500000", "250000", "125000", "100000", "50000", "20000", "10000", "5000" };

        /// <summary>
        /// Used for a channel the driver currently lists. The device is marked plugged in, and
        /// SerialNumber and Name are taken from the channel config.
        /// </summary>
        public VectorDevice(XLDriver vectorDriver, XLClass.xl_channel_config vectorOwnChannelConfig, int vectorAppChannel)
        {
            this._vectorDriver = vectorDriver;
            _vectorAppChannel = vectorAppChannel;
            this._vectorChannelConfig = vectorOwnChannelConfig;
            this._isPluggedIn = true;
            SerialNumber = HardwareSerialNumber;
            Name = HardwareName;
        }
        /// <summary>
        /// Used for a device known only by serial and name. It stays unplugged, so OpenChannel
        /// throws until CheckPluggedIn finds a matching driver channel.
        /// </summary>
        public VectorDevice(string SerialNumber, string Name)
        {
            this.SerialNumber = SerialNumber;
            this.Name = Name;
            this._isPluggedIn = false;
        }

        public string HardwareSerialNumber
        {
            get {
                if (_vectorChannelConfig.serialNumber.ToString() == "")
                    _vectorChannelConfig.serialNumber = 0;
                // Returns the config's serial number as decimal text.
                return _vectorChannelConfig.serialNumber.ToString(); 
            }
        }

        /// <summary>
        /// returns the name of the Device
        /// </summary>
        public string HardwareName
        {
            get 
            {
                string temp;
                // Cuts the driver name at its first NUL character, so "CAN1\0\0" becomes "CAN1".
                if (_vectorChannelConfig.name.Contains("\0"))
                    temp = _vectorChannelConfig.name.Remove(_vectorChannelConfig.name.IndexOf('\0'));
                else
                    temp = _vectorChannelConfig.name;
                    
                return temp;
            }
        }

        public override bool SupportsSilentMode
        {
            get
            {
               
                // Queries the driver version on every read. Only version 1360 reports no silent
                // mode; every other version reports support.
                dllVersion = VectorDriver.Instance.GetDriverVersion();
                switch (dllVersion)
                {
                    case 1360:
                        return false;

                    default:    // all other versions
                        return true;
                }
            }
        }


        public override event NewCanMsgDelegate CanMessageEvent;

        public override event DeviceUnplugged onDeviceUnplugged;

        public override event ForceCANtraceToGoOffBus forceCANtraceToGoOffBusHandle;


        /// <summary>
        /// A thread is created only when its field is null. StopListening clears a field only if
        /// that thread ended within 100 ms, so a new thread is made only in that case.
        /// </summary>
        public override void StartListening()
        {
            if (_receiveThread == null)
            {
                this._receiveThread = new Thread(ReadLoop);
                this._receiveThread.Priority = ThreadPriority.Normal;
                this._receiveThread.Name = "Read thread for " + Name + " (serial: " + SerialNumber + ")";
            }
            _receiveThreadRun = true;
            this._receiveThread.Start();
            if (_requestCANChipStatusThread == null)
            {
                this._requestCANChipStatusThread = new Thread(RequestChipStatus);
                this._requestCANChipStatusThread.Priority = ThreadPriority.Normal;
                this._requestCANChipStatusThread.Name = "Reading Chip state From " + Name + " (serial: " + SerialNumber + ")";
            }
            _requestCANChipStatusThreadRun = true;
            this._requestCANChipStatusThread.Start();
        }

        /// <summary>
        /// Does nothing if already on the bus. Otherwise it activates the channel on the open port,
        /// so OpenChannel must have run first.
        /// </summary>
        public override void GoOnBus()
        {
            if (isOnBus)
                return;

            lock (staticLockObj)
            {
                VectorDriver.Instance.ActivateChannel(_vectorPortHandle, _vectorChannelConfig.channelMask);
            }
     
            // Asks the driver to signal _eventHandle, which ReadLoop waits on. This call is made
            // outside the static lock.
            _vectorDriver.XL_SetNotification(_vectorPortHandle, ref _eventHandle, 1);
            isOnBus = true;
        }
        public override void GoOffBus()
        {
            // Does nothing when already off the bus. The port itself stays open; the next
            // OpenChannel or Close releases it.
            if (isOnBus == false)
                return;

            lock(staticLockObj)
            {
                VectorDriver.Instance.CloseChannel(_vectorPortHandle, _vectorChannelConfig.channelMask);
            }
            

            // isOnBus is cleared only after the driver call; if the driver call throws, the flag
            // stays true.
            isOnBus = false;
        }
        /// <summary>
        /// Clears both run flags, then gives each thread up to 100 ms to end. A thread field is
        /// nulled only if that thread finished in time.
        /// </summary>
        public override void StopListening()
        {
            try
            {
                _receiveThreadRun = false;
                if (_receiveThread.Join(100))
                    _receiveThread = null;
                this._requestCANChipStatusThreadRun = false;
                if (_requestCANChipStatusThread.Join(100))
                    _requestCANChipStatusThread = null;
            }
            catch (Exception ex) { throw (ex); }
        }
        /// <summary>
        /// Builds an XL_TRANSMIT_MSG event from the message and sends it on this channel's mask
        /// under the static lock.
        /// </summary>
        public override void SendCan(CanMessageData tempMsg)
        {

            uint id29bit = 0;
            CanMessageData msg = tempMsg;
            msg.TXRX = "Tx";

            //ab hier wird die eigene Message erstellt, welche dann an die Hardware gehen soll
            XLDefine.XL_Status xlStatus = XLDefine.XL_Status.XL_SUCCESS;
            XLClass.xl_event xl_Event = new XLClass.xl_event();
            xl_Event.tag = XLDefine.XL_EventTags.XL_TRANSMIT_MSG;

            if (msg.isExtended)
                id29bit = 2147483648U; //Msb ist immer gesetzt bei extended Adresses. diese Zahl ist das 31. Bit auf 1 gesetzt

            if (msg.isRemoteFrame)
                xl_Event.tagData.can_Msg.flags |= XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_REMOTE_FRAME;

            xl_Event.tagData.can_Msg.data = msg.CanData;
            xl_Event.tagData.can_Msg.dlc = (ushort)msg.Dlc;
            //id29bit enthält das XL_CAN_EXT_MSG_ID aka dem msb, also xêtended id bit
            xl_Event.tagData.can_Msg.id = id29bit | msg.CanId_29bit;

            //ab hier sende ich die Nachricht
            lock(staticLockObj)
            {
                xlStatus = _vectorDriver.XL_CanTransmit(_vectorPortHandle, _vectorChannelConfig.channelMask, xl_Event);
            }
            // A full transmit queue returns just like success and raises no exception. Any other
            // status throws a VectorException naming the software channel and the status.
            switch (xlStatus)
            { 
                case XLDefine.XL_Status.XL_SUCCESS:
                case XLDefine.XL_Status.XL_ERR_QUEUE_IS_FULL:
                    return;
            }

            throw new VectorException("Error sending message, ch:" + msg.SoftwareChannel + " " + xlStatus.ToString());
        }
        /// <summary>
        /// Needs the device to be plugged in. It reopens the port, applies silent or normal output,
        /// then sets bitrate and timing segments; the first failing step throws.
        /// </summary>
        public override void OpenChannel()
        {
            XLDefine.XL_Status xlStatus;
            uint bbr_rmTseg1 = 0, bbr_rmTseg2 = 0, bbr_rmSam = 0, bbr_rmSJW = 0;

            XLClass.xl_chip_params chipParams = new XLClass.xl_chip_params();

            if (!_isPluggedIn)
                throw new VectorHWException("Error opening channel because " + Name + " Serial No." + SerialNumber + " is not plugged in");
            if (isSilent)
                _vectorChannelConfig.busParams.outputMode = 0;	// silent mode is activated
            else
                _vectorChannelConfig.busParams.outputMode = 1;	// silent mode is deactivated, normal mode is initialized

            lock (staticLockObj)
            {
                // Going off bus keeps the port, which holds the channel's init access, so the one
                // of the last time on bus is closed before a new one is opened.
                if (_vectorPortHandle >= 0)
                    _vectorDriver.XL_ClosePort(_vectorPortHandle);
                VectorDriver.Instance.OpenChannel(ref _vectorPortHandle, (uint)_vectorAppChannel,  ref  _vectorChannelConfig.channelMask);
            }

            lock (staticLockObj)
            {
                xlStatus = _vectorDriver.XL_CanSetChannelOutput(_vectorPortHandle, _vectorChannelConfig.channelMask, (XLDefine.XL_OutputMode)_vectorChannelConfig.busParams.outputMode);
            }

            if (xlStatus != XLDefine.XL_Status.XL_SUCCESS)
                throw new VectorException("Error setting channel output");

            // Fills the four timing values from SamplePoint and Bitrate. They are narrowed to
            // bytes when copied into chipParams.
            CalculateBusParams(SamplePoint, Bitrate, ref bbr_rmTseg1, ref bbr_rmTseg2, ref bbr_rmSam, ref bbr_rmSJW);

            chipParams.bitrate = Bitrate;

            chipParams.sam = (byte)bbr_rmSam;
            chipParams.sjw = (byte)bbr_rmSJW;
            chipParams.tseg1 = (byte)bbr_rmTseg1;
            chipParams.tseg2 = (byte)bbr_rmTseg2;

            lock(staticLockObj)
            {
                xlStatus = _vectorDriver.XL_CanSetChannelParams(_vectorPortHandle, _vectorChannelConfig.channelMask, chipParams);
                if (xlStatus != XLDefine.XL_Status.XL_SUCCESS)
                    throw new VectorHWException("Could not set bitrate. Bitrate:" + chipParams.bitrate.ToString() + " SamplingPoint: " + SamplePoint.ToString());
            }
            

        }
       
        /// <summary>
        /// Each stage has its own try block, and every exception is swallowed, so later stages
        /// still run if an earlier one fails.
        /// </summary>
        public override void Close()
        {

            try
            {
                if (_receiveThreadRun)
                {
                    _receiveThreadRun = false;
                    _receiveThread.Join(100);
                }
                if (_requestCANChipStatusThreadRun)
                {
                    _requestCANChipStatusThreadRun = false;
                    _requestCANChipStatusThread.Join(100);
                }
            }
            catch (Exception) // if join fails throw away
            { }

            // Any thread still referenced here is aborted. This includes threads that already
            // ended, because the joins above do not clear the fields.
            try
            {
                if (_receiveThread != null)
                {
                    _receiveThread.Abort();
                    _receiveThread = null;
                }

                if (_requestCANChipStatusThread != null)
                {
                    _requestCANChipStatusThread.Abort();
                    _requestCANChipStatusThread = null;
                }
            }
            catch (Exception )
            { }
            try
            {
                lock (staticLockObj)
                {
                    _vectorDriver.XL_ClosePort(_vectorPortHandle);
                    // Resetting the handle to -100 means a later OpenChannel does not close this
                    // port a second time.
                    _vectorPortHandle = -100;
                    isOnBus = false;
                }

            }
            catch (Exception) { }


        }
        /// <summary>
        /// Creates its own XLDriver instance to open the driver's hardware configuration dialog,
        /// independent of this channel.
        /// </summary>
        public void PopUpVectorDeviceSettings()
        {
            XLDriver vectorDriver = new XLDriver();
            vectorDriver.XL_PopupHwConfig();
        }
        /// <summary>
        /// Every 50 ms, asks the driver for the chip state; ReadLoop picks up the resulting
        /// XL_CHIP_STATE events. A VectorHWException ends the loop and raises onDeviceUnplugged.
        /// </summary>
        void RequestChipStatus()
        {
            try
            {
                while (_requestCANChipStatusThreadRun)
                {
                    System.Threading.Thread.Sleep(50);
                    _vectorDriver.XL_CanRequestChipState(_vectorPortHandle, _vectorChannelConfig.channelMask);
                }
            }
            catch (VectorHWException) 
            { 
                if (onDeviceUnplugged != null)
                onDeviceUnplugged(this);
            }
            finally
            {
                _requestCANChipStatusThreadRun = false;
            }
        }

        public void ReadLoop()
        {
            try
            {
                ++m_threadsRunning;
                XLDefine.XL_Status xlStatus = XLDefine.XL_Status.XL_SUCCESS;

                WaitResults waitResult = WaitResults.WAIT_OBJECT_0;
                // Starting from 0xFF means the first chip-state event is reported unless its
                // status byte is also 0xFF.
                oldChipState = 0xFF;

                while (_receiveThreadRun)
                {
                    // The 50 ms timeout lets the loop see a cleared run flag soon after
                    // StopListening or Close, even when no events arrive.
                    waitResult = (WaitResults)WaitForSingleObject(_eventHandle, 50);

                    if (_receiveThreadRun == false) break;

                    if (waitResult == WaitResults.WAIT_TIMEOUT) continue;
                    // WAIT_FAILED leaves the loop with an exception. Only VectorHWException is
                    // caught below, so it is neither handled nor reported as an unplug here.
                    if (waitResult == WaitResults.WAIT_FAILED) throw new Exception("Wait Failed in Vector Read Thread (" + Name + ")");

                    xlStatus = XLDefine.XL_Status.XL_SUCCESS;
                    // Drains the receive queue until XL_Receive returns anything other than
                    // success, then goes back to waiting on the handle.
                    while (xlStatus == XLDefine.XL_Status.XL_SUCCESS && _receiveThreadRun)
                    {
                        CanMessageData messageData = new CanMessageData();
                        XLClass.xl_event receivedEvent = new XLClass.xl_event();

                        xlStatus = _vectorDriver.XL_Receive(_vectorPortHandle, ref receivedEvent);
                        if (xlStatus == XLDefine.XL_Status.XL_SUCCESS)
                        {

                            #region ChipStatus
                            // we only pass the chip state, if there is a change:
                            if (receivedEvent.tag == XLDefine.XL_EventTags.XL_CHIP_STATE && oldChipState != (int)receivedEvent.tagData.chipState.busStatus)
                            {
                                {
                                    // Statuses other than the four mapped ones leave CHIPSTATE at
                                    // its default value.
                                    ChipInfo info = new ChipInfo();
                                    if (receivedEvent.tagData.chipState.busStatus == XLDefine.XL_BusStatus.XL_CHIPSTAT_BUSOFF)
                                        info.CHIPSTATE = ECHIPSTATE.BUSOFF;
                                    if (receivedEvent.tagData.chipState.busStatus == XLDefine.XL_BusStatus.XL_CHIPSTAT_ERROR_ACTIVE)
                                        info.CHIPSTATE = ECHIPSTATE.ACTIVE;
                                    if (receivedEvent.tagData.chipState.busStatus == XLDefine.XL_BusStatus.XL_CHIPSTAT_ERROR_PASSIVE)
                                        info.CHIPSTATE = ECHIPSTATE.PASSIVE;
                                    if (receivedEvent.tagData.chipState.busStatus == XLDefine.XL_BusStatus.XL_CHIPSTAT_ERROR_WARNING)
                                        info.CHIPSTATE = ECHIPSTATE.WARNING;
                                    info.CHANNEL = this.SoftwareChannel;
                                    if (onCANChipStateChange != null)
                                    {
                                        onCANChipStateChange(info);
                                    }
              
                                    
                                }
                                // Recorded so that repeated events with the same status are not
                                // reported again.
                                oldChipState = (byte)receivedEvent.tagData.chipState.busStatus;
                            }
                            #endregion ChipStatus

                            #region message
                            // Any event that is not a received message, including chip-state
                            // events, stops here and the next event is read.
                            if (receivedEvent.tag != XLDefine.XL_EventTags.XL_RECEIVE_MSG) continue;
                            messageData.TXRX = "Rx";

                            // The error flag takes precedence: a frame flagged as both error and
                            // remote is marked only as an error frame.
                            if ((receivedEvent.tagData.can_Msg.flags & XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_ERROR_FRAME) == XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_ERROR_FRAME)
                            {
                                messageData.isErrorFrame = true;
                            }
                            else if ((receivedEvent.tagData.can_Msg.flags & XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_REMOTE_FRAME) == XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_REMOTE_FRAME)
                            {
                                messageData.isRemoteFrame = true;
                            }

                            // The mask keeps the low 29 bits, and bit 31 marks the ID as extended,
                            // so 0x80000123 gives CanId_29bit 0x123 with isExtended true.
                            messageData.CanId_29bit = (receivedEvent.tagData.can_Msg.id & 0x1FFFFFFF);

                            if (receivedEvent.tagData.can_Msg.id >= 0x80000000U)
                            {
                                messageData.isExtended = true;
                            }

                            // The message is passed on only when none of the OVERRUN, NERR and
                            // TX_REQUEST flags are set; otherwise it is dropped silently.
                            if ((((receivedEvent.tagData.can_Msg.flags & XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_OVERRUN)
                                & XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_OVERRUN) != XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_OVERRUN)
                                && (((receivedEvent.tagData.can_Msg.flags & XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_NERR)
                                & XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_NERR) != XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_NERR)
                                && ((receivedEvent.tagData.can_Msg.flags & XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_TX_REQUEST)
                                != XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_TX_REQUEST)
                                )
                            {
                                // TX_COMPLETED marks an echo of a frame this channel sent, so it
                                // is reported as "Tx".
                                if ((receivedEvent.tagData.can_Msg.flags & XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_TX_COMPLETED) == XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_TX_COMPLETED)
                                {
                                    messageData.TXRX = "Tx";
                                }

                                // The timestamp is divided by 1,000,000,000, so 2,500,000,000
                                // becomes 2.5.
                                messageData.Time = Convert.ToDouble(receivedEvent.timeStamp) / 1000000000.0;
                                messageData.Dlc = (uint)receivedEvent.tagData.can_Msg.dlc;

                                // Error frames are reported with a Dlc of 0, whatever the driver's
                                // dlc field says.
                                if (messageData.isErrorFrame == true)
                                    messageData.Dlc = 0;

                                messageData.CanData = receivedEvent.tagData.can_Msg.data;

                                messageData.SoftwareChannel = this.SoftwareChannel;
                                //hier muss die Nachricht über das Event 
                                if(CanMessageEvent != null )
                                CanMessageEvent(messageData);

                            }
                            #endregion message
                        }
                    } // while
                }
            }
            catch (VectorHWException)
            {
                // Raised on the read thread, so handlers run on that thread. The finally block
                // then clears the run flag.
                if (onDeviceUnplugged != null)
                    onDeviceUnplugged(this);
            }
            finally
            {
                _receiveThreadRun = false;
                --m_threadsRunning;
            }
        }
        public override string[] PossibleBitrates
        {
            get
            {
                // Returns the same array instance each time, so changes a caller makes show up in
                // later calls.
                return possibleBitRates;
            }
        }

        public override bool SupportsCanFD
        {
            get { return false; }
        }

        public override string[] PossibleCanFdNominalBitrates
        {
            get { return new string[0]; }
        }

        public override string[] PossibleCanFdDataBitrates
        {
            get { return new string[0]; }
        }
        /// <summary>
        /// Sample points are percentages written as strings with a comma decimal separator. Any
        /// bitrate not listed returns { "0" }.
        /// </summary>
        public override string[] GetPossibleSamplingPoints(string BitRateString)
        {
            if (BitRateString == "1000000")
            {
                string[] temp = { "75", "62,5" };
                return temp;
                
            }
            if (BitRateString == "800000")
            {
                string[] temp = { "80", "60" };
                return temp;
            }
            if (BitRateString == "500000")
            {
                string[] temp = { "87,5", "62,5" };
                return temp;
            }
            if (BitRateString == "250000")
            {
                string[] temp = { "87,5", "62,5" };
                return temp;
            }

            if (BitRateString == "125000")
            {
                string[] temp = { "87,5", "62,5" };
                return temp;
            }
            if (BitRateString == "100000")
            {
                string[] temp = { "87,5", "62,5" };
                return temp;
            }
            if (BitRateString == "50000")
            {
                string[] temp = { "87,5", "62,5" };
                return temp;
            }
            if (BitRateString == "20000")
            {
                string[] temp = { "87,5", "62,5" };
                return temp;
            }
            if (BitRateString == "10000")
            {
                string[] temp = { "87,5", "62,5" };
                return temp;
            }
            if (BitRateString == "5000")
            {
                string[] temp = { "68" };
                return temp;
            }
            //default
            string[] temp3 = { "0" };
            return temp3;
            
        }

        public override bool isPluggedIn
        {
            get
            {
               return _isPluggedIn;

            }
        }
        /// <summary>
        /// checks if device is currently connected in VectorDriver.xl... device list
        /// </summary>
        override public void CheckPluggedIn()
        {
            // The device starts as unplugged, then is marked plugged in if any listed device
            // equals this one.
            List<IDevice> newdevicelist2 = VectorDriver.Instance.getDeviceList();

            _isPluggedIn = false;
            foreach (IDevice newDeve in newdevicelist2)
            {
                if (newDeve.Equals(this))
                {
                    VectorDevice newDev = (VectorDevice)newDeve;

                    //ermittle das device und verwende dessen VectorDriver und Channelconfig
                    _isPluggedIn = true;

                    // Copies the driver, app channel and channel config from the matching listed
                    // device, so later port calls use its current values.
                    _vectorDriver = newDev._vectorDriver;
                    _vectorAppChannel = newDev._vectorAppChannel;
                    _vectorChannelConfig = newDev._vectorChannelConfig;
                }
            }
        }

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

        public override void RequireChipStateEvent()
        {
            // Makes ReadLoop report the next chip-state event even if the status has not changed.
            oldChipState = 0xFF;
        }

        #region IDisposable implementation
        /// <summary>
        /// The _disposed guard ensures Close runs only once, however many times Dispose is called.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            Trace.WriteLine("VectorDevice::Dispose(" + disposing + ")");
            if (_disposed)
                return;

            this.Close();

            _disposed = true;

            // let base class do its own cleanup
            base.Dispose(disposing);
        }
        #endregion

        public override int ThreadsRunning
        {
            // Counts only running ReadLoop threads; the chip-state thread is not included.
            get { return m_threadsRunning; }
        }
    }
}
