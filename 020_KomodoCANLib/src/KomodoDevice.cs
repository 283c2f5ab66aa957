/*
 * Drives one CAN channel of a Komodo adapter behind the IDevice interface, calling only the
 * KomodoApi wrappers. A device built with a port and handle is usable at once; one built from
 * saved settings must get its port, handle and channel from CheckPluggedIn first. OpenChannel
 * acquires features and sets bitrate, timeout and latency. GoOnBus then powers the target, enables
 * the device, checks the bus state and takes a timestamp offset, and StartListening starts
 * ReadLoop on its own thread. ReadLoop and SendCan share the native handle and serialize their
 * library calls with lock(this). GoOffBus, StopListening and Close undo these steps.
 */
using System;
using System.Linq;
using CANLib;
using System.Threading;

namespace KomodoCANLib
{
    public class KomodoDevice : IDevice
    {
        #region Private Variables

        /// <summary>
        /// Polled by ReadLoop on every pass. StartListening sets it; StopListening, Close and
        /// ReadLoop's own exit paths clear it.
        /// </summary>
        private bool _receiveThreadRun;
        private Thread _receiveThread = null;
        private bool _isPluggedIn = false;
        /// <summary>
        /// Adapter port number. Its parity picks the channel letter.
        /// </summary>
        private int _komodoPort;
        /// <summary>
        /// Native handle that every KomodoApi call uses. CheckPluggedIn refreshes it from the
        /// driver's current device list.
        /// </summary>
        private int _handle;
        private km_can_ch_t _channelLetter = km_can_ch_t.KM_CAN_CH_A;
        /// <summary>
        /// Status returned by km_can_query_bus_state in GoOnBus. StartListening starts the reader
        /// only when this equals KM_OK, and the field's default of 0 is also KM_OK.
        /// </summary>
        private int _currentBusState;
        /// <summary>
        /// Device timestamp taken by the read in GoOnBus. ReadLoop subtracts it from every frame
        /// timestamp so that times count from going on bus.
        /// </summary>
        private ulong _offsetTimestamp;
        /// <summary>
        /// Events word from the last reported chip state change. ReadLoop compares only its
        /// bus-state bits against each new read.
        /// </summary>
        private UInt32 _uiPreviousChipStateFlags = 0;
        private bool _disposed = false;
        /// <summary>
        /// Incremented when ReadLoop starts and decremented in its finally block, so it counts live
        /// read loops; ThreadsRunning exposes it.
        /// </summary>
        int m_threadsRunning = 0;
        /// <summary>
        /// Bitrates in bits per second, as strings, offered through PossibleBitrates.
        /// </summary>
        string[] _possibleBitRates = { "1000000", "500000", "250000", "125000", "100000", "83333", "50000", "20000" };
        #endregion

        #region Events

        public override event NewCanMsgDelegate CanMessageEvent;
        public override event CANChipStateChangeDelegate onCANChipStateChange;
        public override event DeviceUnplugged onDeviceUnplugged;
        public override event ForceCANtraceToGoOffBus forceCANtraceToGoOffBusHandle;

        #endregion

        #region Constructors & Destructors

        /// <summary>
        /// Picks the channel from the port's parity and names the device after it. For example,
        /// port 3 gives channel B and the name "Komodo CAN DUO (Channel B)".
        /// </summary>
        public KomodoDevice(string serialNumber, int komodoPort, int handle)
        {
            string clientString = "";
            SerialNumber = serialNumber;
            _isPluggedIn = true;

            _komodoPort = komodoPort;

            _channelLetter = GetChannelFromPort(_komodoPort);
            _handle = handle;


            if (_channelLetter == km_can_ch_t.KM_CAN_CH_A)
            {
                clientString = "A";
            }
            else if (_channelLetter == km_can_ch_t.KM_CAN_CH_B)
            {
                clientString = "B";
            }
            else
            {
                clientString = "UNKNOWN";
            }

            Name = string.Format("Komodo CAN DUO (Channel {0})", clientString);
        }

        /// <summary>
        /// Used for the Saved Configuration since we dont need the port #
        /// </summary>
        /// <param name="SerialNumber"></param>
        /// <param name="Name"></param>
        public KomodoDevice(string SerialNumber, string Name)
        {
            
            this.SerialNumber = SerialNumber;
            this.Name = Name;
            // _handle and the channel keep their defaults here until CheckPluggedIn finds a
            // matching live device and copies its values in.
            _isPluggedIn = false;
        }

        #endregion

        #region IDevice Overrides

        /// <summary>
        /// Clears the plugged-in flag, then sets it again only if the driver's current list holds a
        /// device equal to this one. From that device it copies the port, handle and channel. If
        /// several entries match, the last one wins.
        /// </summary>
        public override void CheckPluggedIn()
        {
            var LibraryDevicesList = KomodoDriver.Instance.getDeviceList();   //Get list of currently connected devices
            _isPluggedIn = false;

            foreach (IDevice tempDevice in LibraryDevicesList)    //Check if any device can be connected to current Link
            {
                if (tempDevice.Equals(this))  //If a device can connect set plugged in to true
                {
                    KomodoDevice tempKomodo = (KomodoDevice)tempDevice;

                    //update the values
                    this._komodoPort = tempKomodo._komodoPort;
                    this._handle = tempKomodo._handle;
                    this._channelLetter = tempKomodo._channelLetter;
                    this._isPluggedIn = true;

                }//End if
            }//End foreach
        }

        /// <summary>
        /// The three steps sit in separate try blocks, so a failure in one still lets the others
        /// run. The reader gets up to 500 ms to stop before it is aborted, and the features are
        /// released last.
        /// </summary>
        public override void Close()
        {
            try
            {
                if (_receiveThreadRun)
                {
                    _receiveThreadRun = false;

                    _receiveThread.Join(500);

                }

            }
            catch (Exception)
            {
            }

            try
            {
                if (this._receiveThread != null)
                {
                    this._receiveThread.Abort();
                    this._receiveThread = null;
                }

            }
            catch (Exception)
            {
            }

            try
            {
                // The inner release runs first with no flags. Its int result is cast to uint and
                // used as the flag mask for the outer release.
                KomodoApi.km_release(this._handle, (uint)KomodoApi.km_release(_handle, 0));
            }
            catch (Exception)
            {
            }

        }

        /// <summary>
        /// Does nothing when already off bus. Listening stops first, so the reader has exited or
        /// been aborted before km_disable runs. Target power is switched off after the disable.
        /// </summary>
        public override void GoOffBus()
        {

            if (!isOnBus)   //If already off bus return
            {
                return;
            }//End if

            if (_receiveThreadRun)
            {
                StopListening();
            }

            int returnVal = KomodoApi.km_disable(_handle);
            if (returnVal != (int)km_status_t.KM_OK)
            {
                throw new CANHardwareException("Komodo going off bus trouble. Error msg: " + ((km_status_t)returnVal).ToString() + "handle " + _handle.ToString());
            }//End if

            returnVal = KomodoApi.km_can_target_power(_handle, _channelLetter, km_power_t.KM_TARGET_POWER_OFF);
            // isOnBus is cleared before the power-off status is checked. So even when powering off
            // fails and throws, the device counts as off bus.
            isOnBus = false;
            if (returnVal != (int)km_status_t.KM_OK)
            {
                throw new CANHardwareException("Error powering off Komodo " + Name + " Serial No." + SerialNumber + " error " + ((km_status_t)returnVal).ToString());
            }//End if
        }

        /// <summary>
        /// Order: target power on, enable, bus-state query, then one read to set the timestamp
        /// offset. Each step throws on a non-OK status, which leaves isOnBus false and skips the
        /// steps after it. Does nothing when already on bus.
        /// </summary>
        public override void GoOnBus()
        {
            var timing_err_brp = new byte();
            var timing_err_sjw = new byte();
            var timing_err_tseg = new byte();

            var can_info = new KomodoApi.km_can_info_t();
            var can_packet = new KomodoApi.km_can_packet_t();

            int iStatus;
            var can_data = new byte[8];

            if (isOnBus)    //If already goon bus return
            {
                return;
            }//End if

            int komodoStatus = KomodoApi.km_can_target_power(_handle, _channelLetter, km_power_t.KM_TARGET_POWER_ON);
            if (komodoStatus != (int)km_status_t.KM_OK)
            {
                throw new CANHardwareException("Error powering on Komodo " + Name + " Serial No." + SerialNumber + " error " + ((km_status_t)komodoStatus).ToString());
            }//End if

            komodoStatus = KomodoApi.km_enable(_handle);
            if (komodoStatus != (int)km_status_t.KM_OK)
            {
                throw new CANHardwareException("Error going on bus " + Name + " Serial No." + SerialNumber + " error " + ((km_status_t)komodoStatus).ToString());
            }//End if

            // Kept in a field because StartListening later checks it before creating the read
            // thread.
            _currentBusState = KomodoApi.km_can_query_bus_state(_handle, _channelLetter,
                                                                ref timing_err_brp,
                                                                ref timing_err_sjw,
                                                                ref timing_err_tseg);
            if (_currentBusState != (int)km_status_t.KM_OK)
            {
                throw new CANHardwareException("Error querying bus state " + Name + " Serial No." + SerialNumber + " error " + ((km_status_t)_currentBusState).ToString());
            }//End if

            // komodoStatus still holds km_enable's result, which is KM_OK by this point, so
            // isOnBus becomes true.
            isOnBus = komodoStatus == (int)km_status_t.KM_OK;

            // Only a negative return throws. Otherwise the timestamp in the returned info becomes
            // the zero point for every later frame time.
            iStatus = KomodoApi.km_can_read(_handle, ref can_info, ref can_packet,
                                            can_data.Length, can_data);
            if (iStatus < 0)
            {
                throw new CANHardwareException("Error setting offset " + Name + " Serial No." + SerialNumber + " error " + ((km_status_t)iStatus).ToString());
            }//End if

            _offsetTimestamp = can_info.timestamp;

        }

        /// <summary>
        /// Requires a plugged-in device with a handle of 0 or more. The feature set it acquires
        /// depends on the channel and on silent mode, and the granted mask must equal the request
        /// exactly.
        /// </summary>
        public override void OpenChannel()
        {
            UInt32 uiTsegPhase1 = 0;
            UInt32 uiTsegPhase2 = 0;
            UInt32 uiSWJ = 0;
            UInt32 uiBrp = 0;

            if (!_isPluggedIn)
            {
                throw new CANHardwareException("Error opening channel because " + Name + " Serial No." + SerialNumber + " is not plugged in");
            }//End if

            if (_handle < 0)
            {
                throw new CANHardwareException("Error opening channel because " + Name + " Serial No." + SerialNumber + " handle is invalid.");

            }//End if

            int featuresReturned;
            // Silent mode requests ISO active plus auto bitrate. Normal mode also adds ISO
            // passive, so on channel A it asks for 8 | 16 | 32 = 56 and accepts only 56 back.
            if (isSilent)
            {
                if (_channelLetter == km_can_ch_t.KM_CAN_CH_A)
                {
                    featuresReturned = KomodoApi.km_acquire(_handle, KomodoApi.KM_FEATURE_CAN_A_ISO_ACTIVE | KomodoApi.KM_FEATURE_CAN_A_AUTO_BITRATE);

                    if (featuresReturned !=
                        (KomodoApi.KM_FEATURE_CAN_A_ISO_ACTIVE | KomodoApi.KM_FEATURE_CAN_A_AUTO_BITRATE))
                    {
                        throw new CANHardwareException("Error acquiring features " + Name + " Serial No." + SerialNumber);
                    }//End if
                }
                else if (_channelLetter == km_can_ch_t.KM_CAN_CH_B)
                {
                    featuresReturned = KomodoApi.km_acquire(_handle, KomodoApi.KM_FEATURE_CAN_B_ISO_ACTIVE | KomodoApi.KM_FEATURE_CAN_B_AUTO_BITRATE);

                    if (featuresReturned !=
                        (KomodoApi.KM_FEATURE_CAN_B_ISO_ACTIVE | KomodoApi.KM_FEATURE_CAN_B_AUTO_BITRATE))
                    {
                        throw new CANHardwareException("Error acquiring features " + Name + " Serial No." + SerialNumber);
                    }//End if
                }
                else
                {
                    throw new CANHardwareException("Error acquiring features " + Name + " Serial No." + SerialNumber);
                }
               
            }
            else
            {
                if (_channelLetter == km_can_ch_t.KM_CAN_CH_A)
                {
                    featuresReturned = KomodoApi.km_acquire(_handle, KomodoApi.KM_FEATURE_CAN_A_ISO_ACTIVE | KomodoApi.KM_FEATURE_CAN_A_ISO_PASSIVE | KomodoApi.KM_FEATURE_CAN_A_AUTO_BITRATE);

                    if (featuresReturned !=
                        (KomodoApi.KM_FEATURE_CAN_A_ISO_ACTIVE | KomodoApi.KM_FEATURE_CAN_A_ISO_PASSIVE | KomodoApi.KM_FEATURE_CAN_A_AUTO_BITRATE))
                    {
                        throw new CANHardwareException("Error acquiring features " + Name + " Serial No." + SerialNumber);
                    }//End if
                }
                else if (_channelLetter == km_can_ch_t.KM_CAN_CH_B)
                {
                    featuresReturned = KomodoApi.km_acquire(_handle, KomodoApi.KM_FEATURE_CAN_B_ISO_ACTIVE | KomodoApi.KM_FEATURE_CAN_B_ISO_PASSIVE | KomodoApi.KM_FEATURE_CAN_B_AUTO_BITRATE);

                    if (featuresReturned !=
                        (KomodoApi.KM_FEATURE_CAN_B_ISO_ACTIVE | KomodoApi.KM_FEATURE_CAN_B_ISO_PASSIVE | KomodoApi.KM_FEATURE_CAN_B_AUTO_BITRATE))
                    {
                        throw new CANHardwareException("Error acquiring features " + Name + " Serial No." + SerialNumber);
                    }//End if
                }
                else
                {
                    throw new CANHardwareException("Error acquiring features " + Name + " Serial No." + SerialNumber);
                }
            }//End if

            CalculateBusParams(SamplePoint, Bitrate, ref uiBrp, ref uiSWJ, ref uiTsegPhase1, ref uiTsegPhase2);
            
            KomodoApi.km_can_bitrate(_handle, _channelLetter, Bitrate);

            // featuresReturned is reused from here on as a plain status for the timeout, configure
            // and latency calls. Each non-OK status throws.
            featuresReturned = KomodoApi.km_timeout(_handle, 40);
            if (featuresReturned != (int)km_status_t.KM_OK)
            {
                throw new CANHardwareException("Error opening channel because " + Name + " Serial No." + SerialNumber + " failed to set timeout" + ((km_status_t)featuresReturned).ToString());
            }//End if

            featuresReturned = KomodoApi.km_can_configure(_handle, KomodoApi.KM_CAN_OPTION_AUTO_BITRATE_SCALE);
            if (featuresReturned != (int)km_status_t.KM_OK)
            {
                throw new CANHardwareException("Error opening channel because " + Name + " Serial No." + SerialNumber + " failed to configure" + ((km_status_t)featuresReturned).ToString());
            }//End if

            featuresReturned = KomodoApi.km_latency(_handle, 20);
            if (featuresReturned != (int)km_status_t.KM_OK)
            {
                throw new CANHardwareException("Error opening channel because " + Name + " Serial No." + SerialNumber + " failed to set latency" + ((km_status_t)featuresReturned).ToString());
            }//End if

            System.Threading.Thread.Sleep(100);
        }

        /// <summary>
        /// Odd ports map to channel B and even ports to A. So ports 0 and 2 give A, and 1 and 3
        /// give B.
        /// </summary>
        private km_can_ch_t GetChannelFromPort(int port)
        {
            if (port % 2 != 0)
            {
                return km_can_ch_t.KM_CAN_CH_B;
            }
            else
            {
                return km_can_ch_t.KM_CAN_CH_A;
            }
        }

        /// <summary>
        /// Builds a packet from the message and submits it asynchronously. It then collects with a
        /// zero timeout, so the call does not wait for the frame to be sent. Any exception,
        /// including the ones thrown inside the try, raises onDeviceUnplugged and is replaced by a
        /// CANHardwareException carrying both statuses.
        /// </summary>
        public override void SendCan(CanMessageData msg)
        {
            var returnStatusSend = 0;
            var returnStatus = 0;
            var can_packet = new KomodoApi.km_can_packet_t();
            UInt32 timestamp = 0;


            try
            {
                can_packet.dlc = (byte)msg.Dlc;
                // The id comes from CanId_29bit whether or not the frame is extended. extend_addr
                // tells the library which form applies.
                can_packet.id = msg.CanId_29bit;

                can_packet.extend_addr = msg.isExtended ? (byte)1 : (byte)0;
                can_packet.remote_req = msg.isRemoteFrame ? (byte)1 : (byte)0;

                // Clamps the length to 8, so a DLC of 12 sends 8 bytes.
                if (can_packet.dlc > 8)
                {
                    can_packet.dlc = 8;
                }//End if

                // The same lock that ReadLoop holds around km_can_read. Submit and collect
                // therefore never interleave with a read on the shared handle.
                lock (this)
                {
                    // num_bytes is the clamped DLC, so at most 8 bytes of msg.CanData reach the
                    // library.
                    returnStatusSend = KomodoApi.km_can_async_submit(this._handle,
                                                                    this._channelLetter, 
                                                                    0, can_packet, 
                                                                    can_packet.dlc, msg.CanData);

                    returnStatus = KomodoApi.km_can_async_collect(_handle, 0, ref timestamp);
                }//End lock

                if (returnStatusSend != (int)km_status_t.KM_OK)
                {
                    throw new CANHardwareException("km_can_async_submit " + returnStatusSend.ToString());
                }//End if

                // From collect, only KM_COMMUNICATION_ERROR is treated as a failure. Other
                // negative codes, such as KM_CAN_ASYNC_EMPTY or KM_CAN_ASYNC_PENDING, let the send
                // return normally.
                if (returnStatus == (int)km_status_t.KM_COMMUNICATION_ERROR)
                {
                    throw new CANHardwareException("km_can_async_collect " + returnStatus.ToString());
                }//End if

            }
            catch (Exception)
            {
                // Subscribers hear of the unplug before the CANHardwareException below reaches the
                // caller.
                onDeviceUnplugged?.Invoke(this);
                // If the failure came before either native call, both statuses are still 0 and
                // print as KM_OK.
                throw new CANHardwareException(
                    "Error sending message, ch: " +
                    msg.SoftwareChannel.ToString() +
                    " submit " +
                    ((km_status_t)returnStatusSend).ToString() +
                    " and collect " +
                    ((km_status_t)returnStatus).ToString() +
                    ". \n\nPlease unplug and replug the device. Also reconfigure in CAN settings\n\n");
            }//End try
        }

        public override bool HasWarnings
        {
            get { return false; }
        }

        public override string Warnings
        {
            get { return string.Empty; }
        }

        public override bool isPluggedIn
        {
            get { return _isPluggedIn; }
        }

        /// <summary>
        /// OpenChannel honors this by requesting a different feature set when isSilent is set.
        /// </summary>
        public override bool SupportsSilentMode
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// Clears the run flag, gives the reader up to 500 ms to leave ReadLoop, then aborts it and
        /// drops the reference. A later StartListening can then create a fresh thread.
        /// </summary>
        public override void StopListening()
        {
            try
            {
                this._receiveThreadRun = false;
                if (_receiveThread != null)
                {
                    this._receiveThread.Join(500);
                }
            }
            catch (Exception)
            {
            }

            try
            {
                if (this._receiveThread != null)
                {
                    this._receiveThread.Abort();
                    this._receiveThread = null;
                }
            }
            catch (Exception)
            {
            }

        }

        /// <summary>
        /// Starts the reader only when the last bus-state query returned KM_OK. The run flag is set
        /// before Start, so ReadLoop's outer loop does not exit on its first check. Any exception
        /// is swallowed, which leaves the device not listening.
        /// </summary>
        public override void StartListening()
        {
            try
            {
                if (_currentBusState == (int)km_status_t.KM_OK)
                {

                    _receiveThread = new Thread(new ThreadStart(ReadLoop));
                    _receiveThread.Priority = ThreadPriority.AboveNormal;
                    _receiveThread.Name = "Reading From Komodo thread channel" + this._komodoPort + " Serial Number " + this.SerialNumber;
                    _receiveThreadRun = true;
                    _receiveThread.Start();

                    System.Threading.Thread.Sleep(1);

                }
            }
            catch (Exception)
            {
            }
        }

        #endregion

        #region ReadLoop Thread

        //Thread this loop runs on
        public void ReadLoop()
        {
            
            // One CanMessageData object is reused for every frame. Handlers receive that same
            // instance, and it is cleared once they return.
            CanMessageData tempCanData = new CanMessageData();
            var can_info = new KomodoApi.km_can_info_t();
            var can_packet = new KomodoApi.km_can_packet_t();
            var returnStatus = 0;
            int comparisonValue = 0;
            var can_packet_data = new byte[8];

            try
            {

                m_threadsRunning++;

                // The outer loop runs until the flag drops. The inner loop reads frames back to
                // back and exits on a read timeout, or on the stop flag through its break.
                while (this._receiveThreadRun)
                {
                    if (!this._receiveThreadRun) break;     //Stop signal for thread to stop listening for CAN data

                    while (true)
                    {
                        //This is a critical code block and needs to be locked
                        lock (this)
                        {
                            // This break leaves only the inner loop; the outer loop then sees the
                            // cleared flag and ends.
                            if (!this._receiveThreadRun) break; //Stop signal for thread to stop listening for CAN data

                            returnStatus = KomodoApi.km_can_read(this._handle, ref can_info, ref can_packet,
                                           can_packet_data.Length, can_packet_data);
                        }//End lock

                        UInt32 events = can_info.events;


                        ///////Handle Chip Events /////////

                        if ((events & ((UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_LISTEN_ONLY | (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_CONTROL |
                                       (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_WARNING | (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_ACTIVE |
                                       (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_PASSIVE | (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_OFF |
                                       (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_BITRATE)
                            ) != (_uiPreviousChipStateFlags & ((UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_LISTEN_ONLY | (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_CONTROL |
                                                               (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_WARNING | (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_ACTIVE |
                                                               (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_PASSIVE | (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_OFF |
                                                               (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_BITRATE))
                        )
                        {
                            // The mask above covers the seven bus-state bits from 0x1000 to
                            // 0x40000, which together make 0x7F000. A state change is reported
                            // only when these bits differ from the last reported word. Later
                            // checks overwrite earlier ones, so WARNING together with PASSIVE
                            // reports WARNING, and ACTIVE beats all of them.
                            ChipInfo tempChipInfo = new ChipInfo();

                            if ((events & ((UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_PASSIVE)) > 0)
                            {
                                tempChipInfo.CHIPSTATE = ECHIPSTATE.PASSIVE;
                            }

                            if ((events & ((UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_OFF)) > 0)
                            {
                                tempChipInfo.CHIPSTATE = ECHIPSTATE.BUSOFF;
                            }

                            if ((events & ((UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_WARNING)) > 0)
                            {
                                tempChipInfo.CHIPSTATE = ECHIPSTATE.WARNING;
                            }

                            if ((events & ((UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_ACTIVE)) > 0)
                            {
                                tempChipInfo.CHIPSTATE = ECHIPSTATE.ACTIVE;
                            }

                            tempChipInfo.CHANNEL = this.SoftwareChannel;
                            onCANChipStateChange?.Invoke(tempChipInfo);

                            // The whole events word is stored, but only its bus-state bits take
                            // part in the next comparison.
                            _uiPreviousChipStateFlags = events;
                        }//End if



                        // Timeout and overflow are tested by exact equality with the status, while
                        // end of capture is tested as a bit. A timeout only ends the inner loop,
                        // whereas the three errors below throw and end the thread.
                        if (can_info.status == ((UInt32)KmCanReadStatus.KM_READ_TIMEOUT))
                        {
                            break; //Exit while loop if a timeout has occured
                        }//End if

                        if (can_info.status == (UInt32)KmCanReadStatus.KM_READ_ERR_OVERFLOW)
                        {
                            throw new CANHardwareException("km_can_read overflow:");
                        }//End if

                        if (returnStatus == (int)km_status_t.KM_COMMUNICATION_ERROR)
                        {
                            throw new CANHardwareException("km_can_read error:");
                        }//End if

                        if ((can_info.status & (UInt32)KmCanReadStatus.KM_READ_END_OF_CAPTURE) > 0)
                        {
                            throw new CANHardwareException("km_can_read end of capture:");
                        }//End if

                        KmCanReadStatus iCanReadStatus = ((KmCanReadStatus)can_info.status);

                        tempCanData.isExtended = (can_packet.extend_addr == 1);
                        tempCanData.isRemoteFrame = can_packet.remote_req == 1;

                        // A read is passed on as a frame only when it carries none of the
                        // bus-state event bits. A read that reported a state change is therefore
                        // not also emitted as a message.
                        if ((returnStatus >= 0 || can_info.status >= 0 || tempCanData.isRemoteFrame == true) &&
                            (can_info.events & ((UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_LISTEN_ONLY | (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_CONTROL |
                                                (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_WARNING | (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_ACTIVE |
                                                (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_PASSIVE | (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_STATE_OFF |
                                                (UInt32)KmCanReadEvent.KM_EVENT_CAN_BUS_BITRATE)) == 0
                            )
                        {
                            // A read with the error bit becomes an error frame. A read with
                            // arbitration lost and no error bit is skipped, and continue goes
                            // straight to the next read.
                            if (iCanReadStatus.HasFlag(KmCanReadStatus.KM_READ_CAN_ERR))      //Check if it was an error frame
                            {
                                tempCanData.isErrorFrame = true;
                            }
                            else
                            {
                                if (iCanReadStatus.HasFlag(KmCanReadStatus.KM_READ_CAN_ARB_LOST))
                                {
                                    continue;
                                }
                            }//End if

                            tempCanData.CanId_29bit = can_packet.id;
                            // Time is in seconds from going on bus. A frame 75,000,000 ticks after
                            // the offset gets 75,000,000 / 50,000,000 = 1.5 s.
                            tempCanData.Time = Convert.ToDouble(can_info.timestamp - _offsetTimestamp) / KomodoApi.KM_TIMER_FREQ;
                            tempCanData.Dlc = can_packet.dlc;

                            if (tempCanData.Dlc > 8)
                            {
                                tempCanData.Dlc = 8;
                            }

                            comparisonValue = 0;
                            while (comparisonValue < tempCanData.Dlc)
                            {
                                // Bytes are added into CanData rather than assigned. The result
                                // equals the frame's bytes only when CanData holds zeros at this
                                // point.
                                tempCanData.CanData[comparisonValue] += can_packet_data[comparisonValue];
                                comparisonValue++;
                            }//End while

                            tempCanData.SoftwareChannel = this.SoftwareChannel;

                            // A host_gen of 1 marks a frame the host generated, which is labeled
                            // Tx.
                            tempCanData.TXRX = can_info.host_gen == 0x01 ? "Tx" : "Rx";
                            // This exact status is 0x100 | 0xC0 | 0x19 = 0x1D9: an "other"-type
                            // error at the ACK slot with the direction bit 0x20 clear, which is
                            // DIR_TX. Such an error frame is labeled Tx whatever host_gen says.
                            if (iCanReadStatus == (KmCanReadStatus.KM_READ_CAN_ERR | KmCanReadStatus.KM_READ_CAN_ERR_TYPE_OTHER | KmCanReadStatus.KM_READ_CAN_ERR_POS_ACK_SLOT)
                                && tempCanData.isErrorFrame)
                            {
                                tempCanData.TXRX = "Tx";
                            }
                            

                            if (tempCanData.isErrorFrame)
                            {
                                // Error frames are reported with DLC 0, even though their data
                                // bytes were already copied above.
                                tempCanData.Dlc = 0;
                            }

                            // Handlers run on this read thread, not on the thread that started
                            // listening.
                            if (CanMessageEvent != null)
                            {
                                CanMessageEvent(tempCanData);
                            }

                            tempCanData.ClearData();
                        }//End if
                    }//End while

                    // The read holds the lock while it waits, and taking it straight back would
                    // starve a SendCan waiting for it; a read timeout gives the sender its turn.
                    Thread.Sleep(1);
                }//End while
            }
            catch (Exception)
            {
                // Any exception, including the overflow, read error and end of capture thrown
                // above, stops the loop and reports the device as unplugged.
                _receiveThreadRun = false;
                onDeviceUnplugged?.Invoke(this);
            }
            finally
            {
                // Runs on every exit path, so the flag ends cleared and the thread counter comes
                // back down.
                _receiveThreadRun = false;
                m_threadsRunning--;
            }
        }


        #endregion

        #region IDevice Properties

        public override void RequireChipStateEvent() { }

        #endregion

        #region X64 Overrides

        public override string[] PossibleBitrates { get { return _possibleBitRates; } }

        public override bool SupportsCanFD { get { return false; } }

        /// <summary>
        /// No CAN FD support, so both FD bitrate lists are empty.
        /// </summary>
        public override string[] PossibleCanFdNominalBitrates { get { return new string[0]; } }

        public override string[] PossibleCanFdDataBitrates { get { return new string[0]; } }

        /// <summary>
        /// Returns one empty entry whatever bitrate is given, so no sample point choice is offered.
        /// </summary>
        public override string[] GetPossibleSamplingPoints(string BitRateString)
        {
            return new string[1] { "" };
        }

        #endregion

        /// <summary>
        /// Only the first call does work. Close runs only when disposing is true, but base.Dispose
        /// runs in both cases.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if(_disposed)
            {
                return;
            }
            if(disposing)
            {
                this.Close();
            }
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
    }//End KomodoDevice

    /// <summary>
    /// The low byte holds digital input bits 0x01 to 0x80 under mask 0xFF. The bus-state bits run
    /// from 0x1000 to 0x40000, and ReadLoop uses only those.
    /// </summary>
    public enum KmCanReadEvent : UInt32
    {
        KM_EVENT_DIGITAL_INPUT = 0x0100,
        KM_EVENT_DIGITAL_INPUT_MASK = 0x00FF,
        KM_EVENT_DIGITAL_INPUT_1 = 0x0001,
        KM_EVENT_DIGITAL_INPUT_2 = 0x0002,
        KM_EVENT_DIGITAL_INPUT_3 = 0x0004,
        KM_EVENT_DIGITAL_INPUT_4 = 0x0008,
        KM_EVENT_DIGITAL_INPUT_5 = 0x0010,
        KM_EVENT_DIGITAL_INPUT_6 = 0x0020,
        KM_EVENT_DIGITAL_INPUT_7 = 0x0040,
        KM_EVENT_DIGITAL_INPUT_8 = 0x0080,

        KM_EVENT_CAN_BUS_STATE_LISTEN_ONLY = 0x001000,
        KM_EVENT_CAN_BUS_STATE_CONTROL = 0x002000,
        KM_EVENT_CAN_BUS_STATE_WARNING = 0x004000,
        KM_EVENT_CAN_BUS_STATE_ACTIVE = 0x008000,
        KM_EVENT_CAN_BUS_STATE_PASSIVE = 0x010000,
        KM_EVENT_CAN_BUS_STATE_OFF = 0x020000,
        KM_EVENT_CAN_BUS_BITRATE = 0x040000,
    }

    /// <summary>
    /// The top three bits are read outcomes. 0x100 marks a CAN error frame whose low byte gives its
    /// detail: position in bits 0 to 4 (mask 0x1F), direction in bit 5 and type in bits 6 to 7.
    /// 0x200 marks arbitration lost. DIR_TX and TYPE_BIT are both 0, so HasFlag with either of them
    /// is always true.
    /// </summary>
    public enum KmCanReadStatus : UInt32
    {
        KM_READ_TIMEOUT = 0x80000000,
        KM_READ_ERR_OVERFLOW = 0x40000000,
        KM_READ_END_OF_CAPTURE = 0x20000000,       /* reach the end of file */

        KM_READ_CAN_ERR = 0x00000100,
        KM_READ_CAN_ERR_FULL_MASK = 0x000000FF,
        KM_READ_CAN_ERR_POS_MASK = 0x0000001F,
        KM_READ_CAN_ERR_POS_SOF = 0x00000003,
        KM_READ_CAN_ERR_POS_ID28_21 = 0x00000002,
        KM_READ_CAN_ERR_POS_ID20_18 = 0x00000006,
        KM_READ_CAN_ERR_POS_SRTR = 0x00000004,
        KM_READ_CAN_ERR_POS_IDE = 0x00000005,
        KM_READ_CAN_ERR_POS_ID17_13 = 0x00000007,
        KM_READ_CAN_ERR_POS_ID12_5 = 0x0000000F,
        KM_READ_CAN_ERR_POS_ID4_0 = 0x0000000E,
        KM_READ_CAN_ERR_POS_RTR = 0x0000000C,
        KM_READ_CAN_ERR_POS_RSVD_1 = 0x0000000D,
        KM_READ_CAN_ERR_POS_RSVD_0 = 0x00000009,
        KM_READ_CAN_ERR_POS_DLC = 0x0000000B,
        KM_READ_CAN_ERR_POS_DF = 0x0000000A,
        KM_READ_CAN_ERR_POS_CRC_SEQ = 0x00000008,
        KM_READ_CAN_ERR_POS_CRC_DEL = 0x00000018,
        KM_READ_CAN_ERR_POS_ACK_SLOT = 0x00000019,
        KM_READ_CAN_ERR_POS_ACK_DEL = 0x0000001B,
        KM_READ_CAN_ERR_POS_EOF = 0x0000001A,
        KM_READ_CAN_ERR_POS_INTRMSN = 0x00000012,
        KM_READ_CAN_ERR_POS_AEF = 0x00000011,
        KM_READ_CAN_ERR_POS_PEF = 0x00000016,
        KM_READ_CAN_ERR_POS_TDB = 0x00000013,
        KM_READ_CAN_ERR_POS_ERR_DEL = 0x00000017,
        KM_READ_CAN_ERR_POS_ERR_OVRFLG = 0x0000001C,
        KM_READ_CAN_ERR_DIR_MASK = 0x00000020,
        KM_READ_CAN_ERR_DIR_TX = 0x00000000,
        KM_READ_CAN_ERR_DIR_RX = 0x00000020,
        KM_READ_CAN_ERR_TYPE_MASK = 0x000000C0,
        KM_READ_CAN_ERR_TYPE_BIT = 0x00000000,
        KM_READ_CAN_ERR_TYPE_FORM = 0x00000040,
        KM_READ_CAN_ERR_TYPE_STUFF = 0x00000080,
        KM_READ_CAN_ERR_TYPE_OTHER = 0x000000C0,

        KM_READ_CAN_ARB_LOST = 0x00000200,
        KM_READ_CAN_ARB_LOST_POS_MASK = 0x000000FF,
    }

    /// <summary>
    /// 0 is success. -1 to -15 are general failures and -101 to -108 are CAN-specific. Error
    /// messages print these names, and a code not listed here prints as its number.
    /// </summary>
    public enum km_status_t
    {
        KM_OK = 0,

        KM_UNABLE_TO_LOAD_LIBRARY = -1,
        KM_UNABLE_TO_LOAD_DRIVER = -2,
        KM_UNABLE_TO_LOAD_FUNCTION = -3,
        KM_INCOMPATIBLE_LIBRARY = -4,
        KM_INCOMPATIBLE_DEVICE = -5,
        KM_COMMUNICATION_ERROR = -6,
        KM_UNABLE_TO_OPEN = -7,
        KM_UNABLE_TO_CLOSE = -8,
        KM_INVALID_HANDLE = -9,
        KM_CONFIG_ERROR = -10,
        KM_PARAM_ERROR = -11,
        KM_FUNCTION_NOT_AVAILABLE = -12,
        KM_FEATURE_NOT_ACQUIRED = -13,
        KM_NOT_DISABLED = -14,
        KM_NOT_ENABLED = -15,

        KM_CAN_READ_EMPTY = -101,
        KM_CAN_SEND_TIMEOUT = -102,
        KM_CAN_SEND_FAIL = -103,
        KM_CAN_ASYNC_EMPTY = -104,
        KM_CAN_ASYNC_MAX_REACHED = -105,
        KM_CAN_ASYNC_PENDING = -106,
        KM_CAN_ASYNC_TIMEOUT = -107,
        KM_CAN_AUTO_BITRATE_FAIL = -108
    }

    /// <summary>
    /// Cast to int by KomodoApi before it reaches the library.
    /// </summary>
    public enum km_power_t
    {
        KM_TARGET_POWER_QUERY = 2,
        KM_TARGET_POWER_OFF = 0,
        KM_TARGET_POWER_ON = 1
    }

    /// <summary>
    /// These values match GetChannelFromPort's parity rule: even ports give A (0) and odd ports
    /// give B (1).
    /// </summary>
    public enum km_can_ch_t
    {
        KM_CAN_CH_A = 0,
        KM_CAN_CH_B = 1
    }

    public enum km_pin_trigger_t
    {
        KM_PIN_TRIGGER_NONE = 0,
        KM_PIN_TRIGGER_RISING_EDGE = 1,
        KM_PIN_TRIGGER_FALLING_EDGE = 2,
        KM_PIN_TRIGGER_BOTH_EDGES = 3
    }

    public enum km_pin_bias_t
    {
        KM_PIN_BIAS_TRISTATE = 0,
        KM_PIN_BIAS_PULLUP = 1,
        KM_PIN_BIAS_PULLDOWN = 2
    }

    public enum km_pin_drive_t
    {
        KM_PIN_DRIVE_NORMAL = 0,
        KM_PIN_DRIVE_INVERTED = 1,
        KM_PIN_DRIVE_OPEN_DRAIN = 2,
        KM_PIN_DRIVE_OPEN_DRAIN_PULLUP = 3
    }

    public enum km_pin_source_t
    {
        KM_PIN_SRC_SOFTWARE_CTL = 0,
        /// <summary>
        /// CAN A sources run from 17 to 21, B from 33 to 37 and both channels from 49 to 53. In
        /// each group, the same error kind sits at the same offset.
        /// </summary>
        KM_PIN_SRC_ALL_ERR_CAN_A = 17,
        KM_PIN_SRC_BIT_ERR_CAN_A = 18,
        KM_PIN_SRC_FORM_ERR_CAN_A = 19,
        KM_PIN_SRC_STUFF_ERR_CAN_A = 20,
        KM_PIN_SRC_OTHER_ERR_CAN_A = 21,

        KM_PIN_SRC_ALL_ERR_CAN_B = 33,
        KM_PIN_SRC_BIT_ERR_CAN_B = 34,
        KM_PIN_SRC_FORM_ERR_CAN_B = 35,
        KM_PIN_SRC_STUFF_ERR_CAN_B = 36,
        KM_PIN_SRC_OTHER_ERR_CAN_B = 37,

        KM_PIN_SRC_ALL_ERR_CAN_BOTH = 49,
        KM_PIN_SRC_BIT_ERR_CAN_BOTH = 50,
        KM_PIN_SRC_FORM_ERR_CAN_BOTH = 51,
        KM_PIN_SRC_STUFF_ERR_CAN_BOTH = 52,
        KM_PIN_SRC_OTHER_ERR_CAN_BOTH = 53
    }
}
