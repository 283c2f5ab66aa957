/*
 * Holds one snapshot of CAN bus statistics: bus and peak load, per-second and cumulative frame
 * counts split into standard, extended, classic CAN and CAN FD, error counts, plus chip state,
 * channel number and the two bus speeds. The class computes nothing itself; callers write each
 * value through a setter and read it back through the matching getter. ClearAllStatisticValues,
 * which the constructor also runs, zeroes the load and counter fields but leaves chip state,
 * channel and both bus speeds as they were. The two load getters turn NaN into 0.0.
 */
using System;
using System.Windows.Forms;
using log4net;


namespace CanCommon
{
    public class CanBusStatisticInfo
    {
        /// <summary>
        /// A separate counter from _errorFramesPerSec; the two are stored independently, and a
        /// reset zeroes both.
        /// </summary>
        private ulong _errorFramesPerSecondCalculating;
        /// <summary>
        /// Stored exactly as given, NaN included; only the BusLoad getter replaces NaN.
        /// </summary>
        private double _busLoad;
        private double _PeakLoad;
        private ulong _stdDataFramesPerSecond;
        private ulong _extDataFramesPerSecond;
        private ulong _canFramesPerSecond;
        private ulong _canfdFramesPerSecond;
        private ulong _allFramesPerSecond;
        private ulong _stdDataTotalFrames;
        private ulong _extDataTotalFrames;
        private ulong _canTotalFrames;
        private ulong _canFdTotalFrames;
        private ulong _allTotalFrames;
        private ulong _errorMessagesTotal;
        private ulong _errorFramesPerSec;
        /// <summary>
        /// Stays null until first assigned, because neither the constructor nor
        /// ClearAllStatisticValues sets it.
        /// </summary>
        private string _chipState;
        private int _softwareChannel;
        private uint _busSpeed;
        private uint _busSpeedFd;

        public CanBusStatisticInfo()
        {
            ClearAllStatisticValues();
        }

        /// <summary>
        /// Resets only the load and counter fields to zero. _chipState, _softwareChannel, _busSpeed
        /// and _busSpeedFd keep their values, so a reset between measurement periods keeps the
        /// channel's identity and speed settings.
        /// </summary>
        public void ClearAllStatisticValues()
        {
            _busLoad                     = 0.0;
            _PeakLoad                    = 0.0;
            _stdDataFramesPerSecond      = 0;
            _extDataFramesPerSecond      = 0;
            _canFramesPerSecond          = 0;
            _canfdFramesPerSecond        = 0;
            _allFramesPerSecond          = 0;
            _stdDataTotalFrames          = 0;
            _extDataTotalFrames          = 0;
            _canTotalFrames              = 0;
            _canFdTotalFrames            = 0;
            _allTotalFrames              = 0;
            _errorMessagesTotal          = 0;
            _errorFramesPerSec           = 0;
            _errorFramesPerSecondCalculating = 0;
        }

        public UInt64 ErrorFramesPerSecondCalculating
        {
            set
            {
                _errorFramesPerSecondCalculating = value;
            }
            get
            {
                return _errorFramesPerSecondCalculating;
            }
        }

        /// <summary>
        /// Getter example: after BusLoad = double.NaN, reading returns 0.0; after BusLoad = 37.5,
        /// it returns 37.5. There is no range check, so negative values or values above 100 pass
        /// through unchanged.
        /// </summary>
        public double BusLoad
        {
            set
            {
                _busLoad = value;
            }
            get
            {
                if(double.IsNaN(_busLoad))
                {
                    return 0.0;
                }
                else
                {
                    return _busLoad;
                }
            }
        }

        /// <summary>
        /// Same NaN-to-0.0 rule as BusLoad. The setter does not compare against the stored value,
        /// so keeping this a true peak is up to the caller.
        /// </summary>
        public double PeakLoad
        {
            set
            {
                _PeakLoad = value;
            }
            get
            {
                if (double.IsNaN(_PeakLoad))
                {
                    return 0.0;
                }
                else
                {
                    return _PeakLoad;
                }
            }
        }

        public UInt64 StdDataFramesPerSecond
        {
            set
            {
                _stdDataFramesPerSecond = value;
            }
            get
            {
                return _stdDataFramesPerSecond;
            }
        }

        public UInt64 ExtDataFramesPerSecond
        {
            set
            {
                _extDataFramesPerSecond = value;
            }
            get
            {
                return _extDataFramesPerSecond;
            }
        }

        public UInt64 CanFramesPerSecond
        {
            set
            {
                _canFramesPerSecond = value;
            }
            get
            {
                return _canFramesPerSecond;
            }
        }

        public UInt64 CanFdFramesPerSecond
        {
            set
            {
                _canfdFramesPerSecond = value;
            }
            get
            {
                return _canfdFramesPerSecond;
            }
        }

        /// <summary>
        /// A field of its own, not summed from the standard/extended or CAN/CAN FD rates; whoever
        /// fills the object must keep these values consistent.
        /// </summary>
        public UInt64 AllFramesPerSecond
        {
            set
            {
                _allFramesPerSecond = value;
            }
            get
            {
                return _allFramesPerSecond;
            }
        }

        public UInt64 StdTotalFrames
        {
            set
            {
                _stdDataTotalFrames = value;
            }
            get
            {
                return _stdDataTotalFrames;
            }
        }

        public UInt64 ExtDataTotalFrames
        {
            set
            {
                _extDataTotalFrames = value;
            }
            get
            {
                return _extDataTotalFrames;
            }
        }

        public UInt64 CanTotalFrames
        {
            set
            {
                _canTotalFrames = value;
            }
            get
            {
                return _canTotalFrames;
            }
        }

        public UInt64 CanFdTotalFrames
        {
            set
            {
                _canFdTotalFrames = value;
            }
            get
            {
                return _canFdTotalFrames;
            }
        }

        /// <summary>
        /// Like AllFramesPerSecond, not derived from the other totals; it holds whatever the caller
        /// last assigned.
        /// </summary>
        public UInt64 AllTotalFrames
        {
            set
            {
                _allTotalFrames = value;
            }
            get
            {
                return _allTotalFrames;
            }
        }

        public UInt64 ErrorMessagesTotal
        {
            set
            {
                _errorMessagesTotal = value;
            }
            get
            {
                return _errorMessagesTotal;
            }
        }

        public UInt64 ErrorFramesPerSec
        {
            set
            {
                _errorFramesPerSec = value;
            }
            get
            {
                return _errorFramesPerSec;
            }
        }


        /// <summary>
        /// May return null if no state was ever assigned, since ClearAllStatisticValues never sets
        /// it.
        /// </summary>
        public string ChipState
        {
            set
            {
                _chipState = value;
            }
            get
            {
                return _chipState;
            }
        }

        /// <summary>
        /// Survives ClearAllStatisticValues, so it still identifies the channel after counters are
        /// reset.
        /// </summary>
        public int SoftwareChannel
        {
            set
            {
                _softwareChannel = value;
            }
            get
            {
                return _softwareChannel;
            }
        }


        public uint BusSpeed
        {
            set
            {
                _busSpeed = value;
            }
            get
            {
                return _busSpeed;
            }
        }

        /// <summary>
        /// Stored separately from BusSpeed, with no check between the two; both survive a reset.
        /// </summary>
        public uint BusSpeedFd
        {
            set
            {
                _busSpeedFd = value;
            }
            get
            {
                return _busSpeedFd;
            }
        }
    }
}
