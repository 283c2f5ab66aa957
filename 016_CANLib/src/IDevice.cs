/*
 * Abstract base for a CAN interface device. Subclasses supply hardware access: opening the
 * channel, going on and off the bus, listening, sending, plug detection and events. The base keeps
 * shared configuration for channel, bitrates, sample points and silent mode. Send checks that
 * state before handing a frame to the subclass's SendCan. Three lookup helpers turn a sample point
 * and bitrate into bit-timing segment values. Devices are equal when runtime type, serial number
 * and name match, and the base implements the dispose pattern with a finalizer.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;

namespace CANLib
{
    public abstract class IDevice : IDisposable
    {
        private string _name;

        private string _serialNumber;

        private bool _isActive;

        private bool _isOnBus;

        private int _softwareChannel;

        private bool _isSilent;

        private bool _isCanFd;

        /// <summary>
        /// Classic CAN bitrate in bit/s, 500000 until a caller changes it.
        /// </summary>
        private uint _bitrate = 500000;
        private uint _canFdDataBitrate = 5;
        private uint _canfdNominalBitrate = 1000000;
        /// <summary>
        /// Sample points are percentages written with a comma as decimal separator, the same
        /// strings CalculateBusParams and CalculateBusParamsFdData compare against; "87,5" selects
        /// the first branch of CalculateBusParams.
        /// </summary>
        private string _samplePoint = "87,5";
        private string _samplePointFdNominal = "80";
        private string _samplePointFdData = "62,5";

        public abstract string[] PossibleBitrates { get; }

        public abstract Boolean SupportsCanFD { get; }

        public abstract string[] PossibleCanFdDataBitrates { get; }

        public abstract string[] PossibleCanFdNominalBitrates { get; }

        /// <summary>
        /// Returns the sample point strings allowed for a bitrate string, in the same comma form.
        /// </summary>
        public abstract String[] GetPossibleSamplingPoints(String BitRateString);

        public abstract bool SupportsSilentMode { get; }

        public abstract bool isPluggedIn
        {
            get;
        }

        public abstract void CheckPluggedIn();

        public string SerialNumber
        {
            get
            {
                return _serialNumber;
            }
            // Name and serial number can only be set by subclasses and decide Equals and
            // GetHashCode, so they should stay fixed while a device is kept in a hash-based
            // collection.
            protected set
            {
                _serialNumber = value;
            }
        }

        public string Name
        {
            get
            {
                return _name;
            }
            protected set
            {
                _name = value;
            }
        }

        public bool isActive
        {
            get
            {
                return _isActive;
            }
            set
            {
                _isActive = value;
            }
        }

        public int SoftwareChannel
        {
            get
            {
                return _softwareChannel;
            }
            set
            {
                _softwareChannel = value;
            }
        }

        public UInt32 Bitrate
        {
            get
            {
                return _bitrate;
            }
            set
            {
                _bitrate = value;
            }
        }

        public bool isCanFd
        {
            get
            {
                return _isCanFd;
            }
            set
            {
                _isCanFd = value;
            }
        }

        public UInt32 CanFdNominalBitrate
        {
            get
            {
                return _canfdNominalBitrate;
            }
            set
            {
                _canfdNominalBitrate = value;
            }
        }

        public UInt32 CanFdDataBitrate
        {
            get
            {
                return _canFdDataBitrate;
            }
            set
            {
                _canFdDataBitrate = value;
            }
        }

        public string SamplePointFdData
        {
            get
            {
                return _samplePointFdData;
            }
            set
            {
                _samplePointFdData = value;
            }
        }

        public string SamplePointFdNominal
        {
            get
            {
                return _samplePointFdNominal;
            }
            set
            {
                _samplePointFdNominal = value;
            }
        }

        public string SamplePoint
        {
            get
            {
                return _samplePoint;
            }
            set
            {
                _samplePoint = value;
            }
        }

        public bool isSilent
        {
            get
            {
                return _isSilent;
            }
            set
            {
                _isSilent = value;
            }
        }

        public bool isOnBus
        {
            get
            {
                return _isOnBus;
            }
            // Only subclasses can change isOnBus, and Send refuses frames while it is false.
            protected set
            {
                _isOnBus = value;
            }
        }

        public abstract bool HasWarnings
        {
            get;
        }

        public abstract string Warnings
        {
            get;
        }

        /// <summary>
        /// The checks run in a fixed order: silent, active, plugged in, on bus. The first failure
        /// throws CANException naming the frame's SoftwareChannel rather than the device's, and
        /// SendCan is reached only when all pass.
        /// </summary>
        public void Send(CanMessageData msg)
        {
            if(isSilent)
                throw new CANException("Can't send message in silent mode, ch:" + msg.SoftwareChannel);
            if (!isActive)
                throw new CANException("Can't send message on inactive channel, ch:" + msg.SoftwareChannel);
            if(!isPluggedIn)
                throw new CANException("Can't send message on unplugged device, ch:" + msg.SoftwareChannel);
            if(!isOnBus)
                throw new CANException("Can't send message when device is not on bus, ch:" + msg.SoftwareChannel);

            SendCan(msg);
        }

        public abstract void RequireChipStateEvent();

        public abstract event ForceCANtraceToGoOffBus forceCANtraceToGoOffBusHandle;

        public abstract event CANChipStateChangeDelegate onCANChipStateChange;

        public abstract event DeviceUnplugged onDeviceUnplugged;

        public abstract event NewCanMsgDelegate CanMessageEvent;

        public abstract void StartListening();

        public abstract void GoOnBus();

        public abstract void GoOffBus();

        public abstract void StopListening();

        public abstract void SendCan(CanMessageData msg);

        public abstract void OpenChannel();

        public abstract void Close();

        /// <summary>
        /// Sets classic CAN timing segments for a sample point string. With a one-quantum sync
        /// segment, sample point = (1 + tseg1) / (1 + tseg1 + tseg2), so "87,5" gives 14/16 and
        /// "80" gives 8/10. Bitrate matters only for "62,5": 10000 bit/s uses 9 and 6 (10/16), and
        /// any other rate uses 4 and 3 (5/8). An unlisted string leaves all four ref values as
        /// passed.
        /// </summary>
        public void CalculateBusParams(String SamplePoint, uint bitrate, ref uint tseg1, ref uint tseg2, ref uint nosamp, ref uint sjw)
        {
            if (SamplePoint == "87,5")
            {
                tseg1 = 13;
                tseg2 = 2;
                nosamp = 1;
                sjw = 1;
            }
            else if (SamplePoint == "85")
            {
                tseg1 = 16;
                tseg2 = 3;
                nosamp = 1;
                sjw = 1;
            }
            else if (SamplePoint == "80")
            {
                tseg1 = 7;
                tseg2 = 2;
                nosamp = 1;
                sjw = 1;
            }
            else if (SamplePoint == "75")
            {
                tseg1 = 5;
                tseg2 = 2;
                nosamp = 1;
                sjw = 1;
            }
            else if (SamplePoint == "68")
            {
                tseg1 = 16;
                tseg2 = 8;
                nosamp = 1;
                sjw = 1;
            }
            else if (SamplePoint == "62,5" && bitrate == 10000)
            {
                tseg1 = 9;
                tseg2 = 6;
                nosamp = 1;
                sjw = 1;
            }
            else if ((SamplePoint == "62,5") && (bitrate != 10000))
            {
                tseg1 = 4;
                tseg2 = 3;
                nosamp = 1;
                sjw = 1;
            }
            else if (SamplePoint == "60")
            {
                tseg1 = 5;
                tseg2 = 4;
                nosamp = 1;
                sjw = 1;
            }
        }

        /// <summary>
        /// Picks 80 percent nominal timing by bitrate, so 1000000 gives tseg1 31 and tseg2 8, which
        /// is (1+31)/40. Both 500000 and 250000 use 63 and 16, and any other bitrate leaves the ref
        /// values unchanged.
        /// </summary>
        public void CalculateBusParamsFdNominal(uint nominalBitrate, ref uint tseg1, ref uint tseg2, ref uint nosamp, ref uint sjw)
        {
            // SamplePoint NOM= 80%
            if (nominalBitrate == 1000000)
            {
                tseg1 = 31;
                tseg2 = 8;
                nosamp = 1;
                sjw = 1;
            }
            else if (nominalBitrate == 800000)
            {
                tseg1 = 39;
                tseg2 = 10;
                nosamp = 1;
                sjw = 1;
            }
            else if (nominalBitrate == 500000)
            {
                tseg1 = 63;
                tseg2 = 16;
                nosamp = 1;
                sjw = 1;
            }
            else if (nominalBitrate == 250000)
            {
                tseg1 = 63;
                tseg2 = 16;
                nosamp = 1;
                sjw = 1;
            }
        }

        /// <summary>
        /// Matches only exact pairs of sample point and data bitrate, such as "75" with 2000000,
        /// giving (1+14)/20 = 75 percent. Any other pair, even a listed sample point at a different
        /// rate, leaves tseg1, tseg2 and sjw unchanged, and no sample count is set here.
        /// </summary>
        public void CalculateBusParamsFdData(String SamplePointFd, uint bitrateFd, ref uint tseg1, ref uint tseg2, ref uint sjw)
        {
            if (SamplePointFd == "60" && bitrateFd == 8000000)
            {
                tseg1 = 2;
                tseg2 = 2;
                sjw = 1;
            }
            else if (SamplePointFd == "62,5" && bitrateFd == 5000000)
            {
                tseg1 = 4;
                tseg2 = 3;
                sjw = 1;
            }
            else if (SamplePointFd == "70" && bitrateFd == 4000000)
            {
                tseg1 = 6;
                tseg2 = 3;
                sjw = 1;
            }
            else if (SamplePointFd == "75" && bitrateFd == 2000000)
            {
                tseg1 = 14;
                tseg2 = 5;
                sjw = 1;
            }
            else if (SamplePointFd == "80" && bitrateFd == 1000000)
            {
                tseg1 = 31;
                tseg2 = 8;
                sjw = 1;
            }
        }

        public override bool Equals(object obj)
        {
            // Objects of different runtime types never compare equal, even when serial and name
            // match.
            if (obj == null ||
                GetType() != obj.GetType())
            {
                return false;
            }

            IDevice dUT = (IDevice)obj;

            // Uses string equality, so two devices with null serial and null name compare equal.
            if (SerialNumber == dUT.SerialNumber && Name == dUT.Name)
            {
                return true;
            }
            return false;
        }

        public override int GetHashCode()
        {
            // Combines the same two strings Equals compares, so equal devices hash alike; both
            // strings must be non-null when this runs.
            return SerialNumber.GetHashCode() ^ Name.GetHashCode();
        }

        protected IDevice()
        {
        }


        private bool _disposed;
        /// <summary>
        /// Indicates if the object has been disposed of.
        /// </summary>
        public bool isDisposed { get { return _disposed; } }

        /// <summary>
        /// Disposes of the object. 
        /// </summary>
        public void Dispose()
        {
            // Suppressing finalization after explicit disposal keeps Dispose(false) from running
            // later.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Disposes of or finalizes the object depending on the parameter.
        /// </summary>
        /// <param name="disposing">Specifies if the method was called to dispose of or finalize the object.</param>
        protected virtual void Dispose(bool disposing)
        {
            // The base only traces and marks itself disposed; subclasses override this to release
            // their own resources.
            Trace.WriteLine("IDevice::Dispose(" + disposing + ")");
            _disposed = true;
        }

        ~IDevice()
        {
            // Runs only when Dispose was never called, and passes false.
            Dispose(false);
        }

        public abstract int ThreadsRunning { get; }
    }
}
