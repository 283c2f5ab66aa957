/*
 * SoftingDevice adapts one Softing CAN channel, driven through a CANL2Channel, to the IDevice
 * interface, and SoftingStat names a set of integer status codes. The expected call order is
 * OpenChannel, then GoOnBus, then GoOffBus or Close. OpenChannel builds the bus timing in
 * _L2Config through SetUpBus and initializes the channel by name, and GoOnBus hands that same
 * config to the driver. Both constructors subscribe OnCanEvent to the channel's CANEvent. Frames
 * that are received or sent come back through that callback, which turns them into CanMessageData
 * and raises CanMessageEvent only while StartListening has set the gate flag.
 */
using CANL2dotNET;
using CANLib;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace SoftingCANLib
{
    /// <summary>
    /// Wrapper class for single-channel Softing controller
    /// </summary>
    public class SoftingDevice : IDevice
    {
        public override event NewCanMsgDelegate CanMessageEvent;
        public override event CANLib.CANChipStateChangeDelegate onCANChipStateChange;
        public override event DeviceUnplugged onDeviceUnplugged;
        public override event ForceCANtraceToGoOffBus forceCANtraceToGoOffBusHandle;

        /// <summary>
        /// These values are passed as the format argument of CANL2_send_remote and CANL2_send_data
        /// in SendCan, so they must match the codes the driver expects for 11-bit and 29-bit
        /// identifiers.
        /// </summary>
        private const int Standard_Identifier = 0x00;		/* manual: page37{38}:shorter*/
        private const int Extended_Identifier = 0x01;		/* manual: same*/

        /// <summary>
        /// Driver channel name passed to INIL2_intitialize_channel. The constructor for a device
        /// that is not plugged in leaves it null, and only CheckPluggedIn fills it in, from a
        /// matching enumerated device.
        /// </summary>
        private string _channelName;

        /// <summary>
        /// Gate checked at the top of OnCanEvent. It starts false, so no message or chip-state
        /// event is raised until StartListening runs.
        /// </summary>
        private bool _isGeneratingEvents;

        private bool _isPluggedIn;

        private bool _disposed;

        private CANL2Channel _hChannel = new CANL2Channel();
        /// <summary>
        /// Written by SetUpBus during OpenChannel and read by GoOnBus, so OpenChannel must run
        /// first or GoOnBus sends an unfilled config.
        /// </summary>
        private L2CONFIG _L2Config = new L2CONFIG();

        /// <summary>
        /// Every string here is handled by both GetPossibleSamplingPoints and GetPrescaler. A
        /// bitrate added here must be added to both, or they throw CANHardwareException.
        /// </summary>
        private string[] _possibleBitRates = new string[]{"1000000", "800000", "500000", "250000", "125000", "100000", "83333", "50000", "20000", "10000"};


        /// <summary>
        /// Constructor for Softing device class
        /// </summary>
        /// <param Name="channelName "> Softing given name string</param>
        /// <param Name="channelNumber"> The network channel (not device channel) index of this device</param>
        /// <param Name="serial"> The device's unique serial number</param>
        public SoftingDevice(string channelName, uint channelNumber, uint serial)
        {
            SerialNumber = serial.ToString();
            // Name keeps only the part of channelName before the first underscore, for example
            // "Dev_1" with channel 0 gives "Dev (Channel 0)".
            Name = createName(channelName, channelNumber);
            _channelName = channelName;
            _isPluggedIn = true;

            // Each instance owns its own CANL2Channel, so this subscription routes only this
            // channel's callbacks to OnCanEvent.
            _hChannel.CANEvent += new CANL2Channel.CANEventDelegate(OnCanEvent);
        }

        /// <summary>
        /// Constructor for a Softing device that is not plugged in
        /// </summary>
        /// <param SerialNumber="SerialNumber"> the serialnumber to identify this device</param>
        public SoftingDevice(string SerialNumber, string Name)
        {
            this.Name = Name;
            this.SerialNumber = SerialNumber;
            _isPluggedIn = false;

            _hChannel.CANEvent += new CANL2Channel.CANEventDelegate(OnCanEvent);
        }


        /// <summary>
        /// Split on an underscore-free name returns the whole string as element 0, so such names
        /// are kept unchanged. A null channelName throws NullReferenceException here.
        /// </summary>
        private string createName(string channelName, uint hwChannel)
        {
            string[] channelNameCrops = channelName.Split('_');
            return channelNameCrops[0] + " (Channel " + hwChannel+")";
        }

        /// <summary>
        /// Check if the device is plugged in.
        /// Cant see how to do this with this API, so it querys the SoftingDriver (enumerates all devices)
        /// </summary>
        public override void CheckPluggedIn()
        {
            // The flag is cleared before the scan, so a device absent from the fresh list ends up
            // unplugged. A match also copies that device's _channelName, which lets an instance
            // built without a channel name open the channel later. If several entries match, the
            // last one wins.
            List<IDevice> attachedDevices = SoftingDriver.Instance.getDeviceList();
            _isPluggedIn = false;
            foreach (IDevice d in attachedDevices)
            {
                if (d.Equals(this)) // compares serial number only - see overridden IDevice.Equals
                {
                    SoftingDevice SoftingDevice = (SoftingDevice)d;

                    _channelName = SoftingDevice._channelName;

                    _isPluggedIn = true;
                }
            }
        }

        public override bool HasWarnings
        {
            get { return false; }
        }

        public override string Warnings
        {
            get { return ""; }
        }

        public override bool isPluggedIn
        {
            get { return _isPluggedIn; }
        }

        public override bool SupportsSilentMode
        {
            get { return false; }
        }


        /// <summary>
        /// Remote frames send only the identifier and DLC, and data frames also pass CanData. A
        /// nonzero driver return code is turned into a CANHardwareException, which the catch below
        /// catches.
        /// </summary>
        public override void SendCan(CanMessageData msg)
        {
            int retVal = 0;
            int softingFlag = 0;

            try
            {

                if (msg.isExtended)
                {
                    softingFlag = Extended_Identifier; /*29Bit */
                }
                else
                {
                    softingFlag = Standard_Identifier; /*11Bit */
                }


                if (msg.isRemoteFrame == true)
                {
                    retVal = _hChannel.CANL2_send_remote(msg.CanId_29bit, softingFlag, (int)msg.Dlc);
                    if (retVal != 0)
                    {
                        throw new CANHardwareException("CANL2_send_remote: " + retVal);
                    }
                }
                else
                {
                    retVal = _hChannel.CANL2_send_data(msg.CanId_29bit, softingFlag, (int)msg.Dlc, msg.CanData);
                    if (retVal != 0)
                    {
                        throw new CANHardwareException("CANL2_send_data: " + retVal);
                    }
                }
            }
            catch (Exception ex)
            {
                // Every exception, including the driver errors thrown above, ends in this dialog,
                // so SendCan always returns normally and callers cannot detect a failed send.
                MessageBox.Show(ex.ToString());
            }
        }

        public override void StopListening()
        {
            _isGeneratingEvents = false;
        }


        public override void StartListening()
        {
            _isGeneratingEvents = true;
        }


        /// <summary>
        /// CANEvent::
        /// Handler for all CAN events. Create a CanMessageData instance
        /// and throw the CanMessage event.
        /// </summary>
        /// <param name="param"> The content of a callback. In case of an
        /// CAN rx frame: type 01 or type 2 the parameter struct contains 
        /// information about the CAN frame and the timestamp of the event. 
        /// All other callback events contains information about the type of 
        /// the event and a timestamp. For information about the differnet
        /// events see the API manual.
        /// </param>
        /// <param name="type"> The callback type. Different types exists.
        /// For a CAN rx frame the type parameter is stored in the paramter
        /// struct. In other cases the type is delivered as separate parameter 
        /// by the callback. To have the same behaviour for all callback cases
        /// the type is also been packed into the parameter struct.
        /// </param>
        public void OnCanEvent(PARAM_CLASS param, int type)
        {

            CanMessageData msg = new CanMessageData();

            // When listening is off, every callback type is dropped here, including bus-state
            // changes and the error dialogs below.
            if (!_isGeneratingEvents)
            {
                return;
            }

            // The driver timestamp is divided by one million, for example 2500000 becomes 2.5.
            msg.Time = param.Time / (1e6);
            msg.SoftwareChannel = base.SoftwareChannel;
            msg.CanId_29bit = param.Ident;
            msg.Dlc = (uint)param.DataLength;
            msg.TXRX = "Rx";

            // At most the smaller of DataLength and the buffer length is copied. With an 8-byte
            // buffer and DataLength 12, eight bytes are copied while Dlc still reports 12.
            for (int i = 0; (i < param.DataLength) && (i < msg.CanData.Length); i++)
            {
                msg.CanData[i] = param.RCV_data[i];
            }

            // All frame cases share the one msg object and differ only in the isRemoteFrame,
            // isExtended and TXRX flags they set. Standard-identifier cases leave isExtended at
            // its default, and callback types not listed here are ignored.
            switch (type)
            {
                case (int)E_CALLBACK_TYPE_ID.CANL2_CALL_ID_RCV_DATA:  /* Received a Can Message(DataFrame (before CANL2_read()))*/
                    if (CanMessageEvent != null)
                        CanMessageEvent(msg);
                    // ClearData runs only after every subscriber has returned from the synchronous
                    // event call, so a subscriber must take what it needs during the call.
                    msg.ClearData();
                    break;
                case (int)E_CALLBACK_TYPE_ID.CANL2_CALL_ID_RCV_REMOTE: /* Received a Can Message(RemoteFrame (before CANL2_read()))*/
                    msg.isRemoteFrame = true;
                    if (CanMessageEvent != null)
                        CanMessageEvent(msg);
                    msg.ClearData();
                    break;
                case (int)E_CALLBACK_TYPE_ID.CANL2_CALL_ID_SEND_DATA: /* Just Sended a Can Message(DataFrame)*/

                    msg.TXRX = "Tx";
                    if (CanMessageEvent != null)
                        CanMessageEvent(msg);
                    msg.ClearData();
                    break;
                case (int)E_CALLBACK_TYPE_ID.CANL2_CALL_ID_BUSSTATE: /* Busstate from CAN_Interface*/
                    // The bus-state case does not use msg and raises onCANChipStateChange instead.
                    // Any state value other than the three listed maps to OTHER_ERROR.
                    ChipInfo _info = new ChipInfo();
                    _info.CHANNEL = base.SoftwareChannel;
                    switch (param.Bus_state)
                    {
                        case (int)E_CAN_STATE_BUS.CAN_BUS_STATE_ERROR_ACTIVE:
                            _info.CHIPSTATE = ECHIPSTATE.ACTIVE;
                            break;
                        case (int)E_CAN_STATE_BUS.CAN_BUS_STATE_ERROR_PASSIVE:
                            _info.CHIPSTATE = ECHIPSTATE.PASSIVE;
                            break;
                        case (int)E_CAN_STATE_BUS.CAN_BUS_STATE_BUS_OFF:
                            _info.CHIPSTATE = ECHIPSTATE.BUSOFF;
                            break;
                        default:
                            _info.CHIPSTATE = ECHIPSTATE.OTHER_ERROR;
                            break;
                    }
                    if (onCANChipStateChange != null)
                        onCANChipStateChange(_info);
                    break;
                case (int)E_CALLBACK_TYPE_ID.CANL2_CALL_ID_SEND_REMOTE: /* Just Sended a Can Message(RemoteFrame)*/
                    msg.isRemoteFrame = true;
                    msg.TXRX = "Tx";
                    if (CanMessageEvent != null)
                        CanMessageEvent(msg);
                    msg.ClearData();
                    break;
                case (int)E_CALLBACK_TYPE_ID.CANL2_CALL_ID_RCV_DATA_EXT: /* Received a Can Message(ext DataFrame (before CANL2_read()))*/
                    msg.isExtended = true;
                    if (CanMessageEvent != null)
                        CanMessageEvent(msg);
                    msg.ClearData();
                    break;
                case (int)E_CALLBACK_TYPE_ID.CANL2_CALL_ID_SEND_DATA_EXT: /* Just Sended a Can Message(ext DataFrame)*/
                    msg.isExtended = true;
                    msg.TXRX = "Tx";
                    if (CanMessageEvent != null)
                        CanMessageEvent(msg);
                    msg.ClearData();
                    break;
                case (int)E_CALLBACK_TYPE_ID.CANL2_CALL_ID_SEND_REMOTE_EXT: /* Just Sended a Can Message(ext RemoteFrame)*/
                    msg.isExtended = true;
                    msg.isRemoteFrame = true;
                    msg.TXRX = "Tx";
                    if (CanMessageEvent != null)
                        CanMessageEvent(msg);
                    msg.ClearData();
                    break;
                case (int)E_CALLBACK_TYPE_ID.CANL2_CALL_ID_RCV_REMOTE_EXT: /* Received a Can Message(remote ext DataFrame (before CANL2_read()))*/
                    msg.isRemoteFrame = true;
                    msg.isExtended = true;
                    if (CanMessageEvent != null)
                        CanMessageEvent(msg);
                    msg.ClearData();
                    break;
                case (int)E_CALLBACK_TYPE_ID.CANL2_CALL_ID_NOK: /* NOk for sending data*/
                    // The dialog is modal, so the callback blocks until the user closes it, and
                    // then the exception propagates out of OnCanEvent into whatever raised
                    // CANEvent.
                    MessageBox.Show("Sending/Receiving not successful!", "Softing sending/Receiving Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    throw new CANHardwareException("CANL2_read_ac");
                case (int)E_CALLBACK_TYPE_ID.CANL2_CALL_ID_ERROR_FRAME: /* Error Frame*/
                    msg.isErrorFrame = true;
                    if (CanMessageEvent != null)
                        CanMessageEvent(msg);
                    msg.ClearData();
                    break;
                case (int)E_CALLBACK_TYPE_ID.CANL2_CALL_ID_NONE: /* Got NULL pointer callback as input parameter this is a DLL initialization error*/
                    MessageBox.Show("Softing HW not initialized");
                        // GoOffBus returns at once when isOnBus is false, so this only
                        // reinitializes and closes a channel that had gone on bus.
                        GoOffBus();
                    break;
            }
        }


        /// <summary>
        /// Timing values come from CalculateBusParams and the prescaler from GetPrescaler, both
        /// using the current SamplePoint and Bitrate. GetPrescaler throws for a combination it does
        /// not know, so OpenChannel fails before the driver is touched. All acceptance codes and
        /// masks are set to zero.
        /// </summary>
        private void SetUpBus()
        {
            uint busTseg1 = 0;
            uint busTseg2 = 0;
            uint busSam = 0;
            uint busSjw = 0;

            CalculateBusParams(SamplePoint, Bitrate, ref busTseg1, ref busTseg2, ref busSam, ref busSjw);


            _L2Config.s32Prescaler = GetPrescaler(Bitrate);

            _L2Config.s32Tseg1 = (int)busTseg1;
            _L2Config.s32Tseg2 = (int)busTseg2;
            _L2Config.s32Sam = (int)busSam;
            _L2Config.s32Sjw = (int)busSjw;

            _L2Config.s32AccCodeStd = 0x00;
            _L2Config.s32AccMaskStd = 0x00;
            _L2Config.s32AccCodeXtd = 0x00;
            _L2Config.s32AccMaskXtd = 0x00;

            _L2Config.s32OutputCtrl = 0xFB;
            _L2Config.bEnableAck = 1;
            _L2Config.bEnableErrorframe = 1;
        }


        /// <summary>
        /// Requires a plugged-in device, which a device built without a channel name only becomes
        /// after CheckPluggedIn finds it. SetUpBus runs before initialization so that an invalid
        /// bitrate or sample point fails without opening the channel.
        /// </summary>
        public override void OpenChannel()
        {
            if (!_isPluggedIn)
                throw new CANHardwareException("Error opening channel because " + Name + " Serial No."+SerialNumber+" is not plugged in");

            SetUpBus();

            int retVal = _hChannel.INIL2_intitialize_channel(_channelName);

            if (retVal != 0)
                throw new CANHardwareException("Error opening Softing channel: INIL2_intitialize_channel() returned " + retVal);

        }
        

        /// <summary>
        /// Calling this twice is harmless, because the second call returns at once. isOnBus is set
        /// only after the driver accepts the config, so a failure leaves the device off bus.
        /// </summary>
        public override void GoOnBus()
        {
            if (isOnBus)
                return;

            int retVal = _hChannel.CANL2_initialize_fifo_mode(_L2Config);

            if (retVal != 0)
                throw new CANHardwareException("Trouble going on bus: CANL2_initialize_fifo_mode() returned " + retVal);

            isOnBus = true;
        }

        public override void GoOffBus()
        {
            // The channel is reinitialized and closed only when it is on the bus, so the next
            // OpenChannel initializes it again; if the driver returns an error, isOnBus stays true.
            if (!isOnBus)
                return;

            int retVal = _hChannel.CANL2_reinitialize();

            if (retVal != 0)
                throw new CANHardwareException("Softing going off bus trouble. Error msg: " + retVal);

            // The return value of the close call is not checked, and isOnBus is cleared
            // regardless.
            _hChannel.INIL2_close_channel();
            isOnBus = false;
        }


        /// <summary>
        /// Stops event generation and closes the channel, swallowing any exception so that Dispose
        /// can call it unconditionally. isOnBus is left as it was.
        /// </summary>
        public override void Close()
        {
            try
            {
                _isGeneratingEvents = false;

                _hChannel.INIL2_close_channel();

            }
            catch (Exception)
            {
            }
        }

        public override void RequireChipStateEvent()
        {
        }

        public override string[] PossibleBitrates
        {
            get { return _possibleBitRates; }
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
        /// Sample points are percent strings with a comma as decimal separator, and GetPrescaler
        /// compares them literally, so "87,5" and "62,5" must match exactly. Most rates offer two
        /// choices, 83333, 20000 and 10000 offer one, and any other string throws.
        /// </summary>
        public override string[] GetPossibleSamplingPoints(string BitRateString)
        {
            string[] res = new string[2];
            
            if (BitRateString == "1000000")
            {
                res[0] = "75";
                res[1] = "62,5";
            }
            else if (BitRateString == "800000")
            {
                res[0] = "80";
                res[1] = "60";
            }
            else if (BitRateString == "500000")
            {
                res[0] = "87,5";
                res[1] = "62,5";
            }
            else if (BitRateString == "250000")
            {
                res[0] = "87,5";
                res[1] = "62,5";
            }
            else if (BitRateString == "125000")
            {
                res[0] = "87,5";
                res[1] = "62,5";
            }
            else if (BitRateString == "100000")
            {
                res[0] = "87,5";
                res[1] = "62,5";
            }
            else if (BitRateString == "83333")
            {
                res = new string[1];
                res[0] = "75";
            }
            else if (BitRateString == "50000")
            {
                res[0] = "87,5";
                res[1] = "62,5";
            }
            else if (BitRateString == "20000")
            {
                res = new string[1];
                res[0] = "87,5";
            }
            else if (BitRateString == "10000")
            {
                res = new string[1];
                res[0] = "68";
            }
            else
            {
                throw new CANLib.CANHardwareException("Invalid bitrate passed to GetPossibleSamplingPoints()");
            }

            return res;
        }


        /// <summary>
        /// For 500000 down to 50000 the prescaler depends on SamplePoint, and 87,5 gives half the
        /// 62,5 value, for example 250000 gives 2 or 4. A SamplePoint other than those two strings
        /// falls through to the throw at the end. For the other listed rates SamplePoint is
        /// ignored.
        /// </summary>
        private int GetPrescaler(uint bitrate)
        {
            if (bitrate == 1000000)
            {
                return 1;
            }
            else if (bitrate == 800000)
            {
                return 1;
            }
            else if (bitrate == 500000)
            {
                if (SamplePoint == "87,5")
                    return 1;
                else if (SamplePoint == "62,5")
                    return 2;
            }
            else if (bitrate == 250000)
            {
                if (SamplePoint == "87,5")
                    return 2;
                else if (SamplePoint == "62,5")
                    return 4;
            }
            else if (bitrate == 125000)
            {
                if (SamplePoint == "87,5")
                    return 4;
                else if (SamplePoint == "62,5")
                    return 8;
            }
            else if (bitrate == 100000)
            {
                if (SamplePoint == "87,5")
                    return 5;
                else if (SamplePoint == "62,5")
                    return 10;
            }
            else if (bitrate == 83333)
            {
                return 12;
            }
            else if (bitrate == 50000)
            {
                if (SamplePoint == "87,5")
                    return 10;
                else if (SamplePoint == "62,5")
                    return 20;
            }
            else if (bitrate == 20000)
            {
                return 25;
            }
            else if (bitrate == 10000)
            {
                return 32;
            }

            throw new CANLib.CANHardwareException("Invalid bitrate passed to GetPrescaler()");
        }

 

        /// <summary>
        /// The _disposed guard makes repeated calls do nothing beyond the trace line, so Close and
        /// base.Dispose run at most once. Close runs only when disposing is true.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            Trace.WriteLine("SoftingDevice::Dispose(" + disposing + ")");

            if (_disposed)
                return;

            if (disposing)
            {
                Close();
            }

            _disposed = true;

            base.Dispose(disposing);
        }

        /// <summary>
        /// This class starts no threads of its own, and frames reach it through the driver's
        /// CANEvent callback.
        /// </summary>
        public override int ThreadsRunning
        {
            get { return 0; }
        }

    }


    /// <summary>
    /// Zero and positive values name the error-active, error-passive and bus-off states, and
    /// negative values name failure codes.
    /// </summary>
    public class SoftingStat
    {
        public const int canStat_error_active           =  0;
        public const int canStat_error_passive          =  1;
        public const int canStat_bus_off                =  2;
        public const int canStat_Function_not_successful= -1;
        public const int canStat_Timeout_firmware_communication = -104;
        public const int canStat_Invalid_CHANNEL_HANDLE = -1000;
    }
}
