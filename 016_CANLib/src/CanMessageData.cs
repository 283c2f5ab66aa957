/*
 * Holds one CAN frame together with display and routing state, and serves both for received frames
 * and as a template that is copied for sending. The 32-bit identifier packs the extended-frame
 * flag into bit 31 and the identifier into the low 29 bits. The payload array is reallocated
 * whenever Dlc changes value. Every constructor first allocates an 8-byte payload and resets
 * fields through ClearData, then copies or attaches a stop callback. Copy duplicates every field,
 * the callback included, so a copy can halt the sender that produced it.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace CANLib
{
    public class CanMessageData
    {
        protected bool _showingErrorInfo;
        /// <summary>
        /// Callback run by StopSend, where null makes StopSend do nothing; it is set only by the
        /// constructors or Copy and cleared by ClearData.
        /// </summary>
        private StopSendDelegate _stopSend;

        private int _softwareChannel;
        private uint _canId_32bit;
        private bool _isExpanded;
        private bool _isDefinedInDataBase;
        private int _upper;
        private int _lower;
        private int _timeWhenArrived;

        bool _isInternal;

        private String _MessageName;
        private Byte[] _canData;
        private uint _uiDlc;
        private double _dTime;
        private bool _errorFrame;
        private bool _isRemoteTransmissionRequest;
        private bool _isFDChannel;
        private bool _isFDFormatIndicator;
        private bool _isBitRateSwitch;
        private bool _isFDErrorStateIndicator;
        private bool _isTx;
        private String _txrx;
        private bool _isPlayback;

        /// <summary>
        /// Resets the identifier, payload bytes, Dlc, frame flags, name, expansion, channel,
        /// internal flag and stop callback. The payload keeps its current length and only its bytes
        /// are zeroed. Time, TXRX, IsTx, IsPlayback, Upper, Lower, ArriveTime and
        /// isDefinedInDataBase are left unchanged.
        /// </summary>
        public virtual void ClearData()
        {
            CanId_32bit = 0;
            for (int i = 0; i < CanData.Length; ++i)
            {
                CanData[i] = 0;
            }
            // Writes the field directly so the Dlc setter does not swap in a new array.
            _uiDlc = 0;
            _isRemoteTransmissionRequest = false;
            _isFDChannel = false;
            _isFDFormatIndicator = false;
            _isBitRateSwitch = false;
            _isFDErrorStateIndicator = false;
            _errorFrame = false;

            MessageName = "";
            _isExpanded = false;
            _softwareChannel = 0;
            _isInternal = false;
            _stopSend = null;
        }

        public CanMessageData()
        {
            _isInternal = false;
            // CanData must exist before ClearData runs, because ClearData walks its Length.
            CanData = new byte[8];
            ClearData();
        }

        public CanMessageData(StopSendDelegate func)
            : this()
        {
            _stopSend = func;
        }
        /// <summary>
        /// Copy replaces the 8-byte array from this() with one of the source's length and also
        /// takes over the source's stop callback.
        /// </summary>
        public CanMessageData(CanMessageData inValue)
            : this()
        {
            Copy(inValue);
        }

        /// <summary>
        /// The given callback replaces the one Copy took from inValue.
        /// </summary>
        public CanMessageData(CanMessageData inValue, StopSendDelegate func)
            : this(inValue)
        {
            _stopSend = func;
        }

        /// <summary>
        /// Lets whoever holds this frame end the sending that produced it, when a callback was
        /// supplied.
        /// </summary>
        public void StopSend()
        {
            if (_stopSend != null)
                _stopSend();
        }

        public bool IsInternal
        {
            get
            {
                return _isInternal;
            }
            set
            {
                _isInternal = value;
            }
        }

        public bool ShowingErrorInfo
        {
            get
            {
                return _showingErrorInfo;
            }
            set
            {
                _showingErrorInfo = value;
            }
        }

        public int ArriveTime
        {
            get
            {
                return _timeWhenArrived;
            }
            set
            {
                _timeWhenArrived = value;
            }
        }

        public int Upper
        {
            get
            {
                return _upper;
            }
            set
            {
                _upper = value;
            }
        }

        public int Lower
        {
            get
            {
                return _lower;
            }
            set
            {
                _lower = value;
            }
        }

        public virtual Byte[] CanData
        {
            get
            {
                return _canData;
            }
            set
            {
                _canData = value;
            }
        }

        public virtual uint Dlc
        {
            get
            {
                return _uiDlc;
            }

            // Only a change of value reallocates. Any value up to 8 gives a fresh zeroed 8-byte
            // array, and a larger value gives exactly that many bytes, so Dlc 5 yields 8 bytes and
            // Dlc 12 yields 12. The previous payload bytes are discarded, so set Dlc before
            // filling CanData.
            set
            {
                if (_uiDlc != value)
                {
                    _uiDlc = value;

                    if (_uiDlc <= 8)
                    {
                        CanData = new byte[8];
                    }
                    else
                    {
                        CanData = new byte[(int)value];
                    }
                }
            }
        }

        public bool isExpanded
        {
            get
            {
                return _isExpanded;
            }

            set
            {
                _isExpanded = value;
            }
        }

        public bool isDefinedInDataBase
        {
            get
            {
                return _isDefinedInDataBase;
            }
            set
            {
                _isDefinedInDataBase = value;
            }
        }

        public virtual double Time
        {
            get
            {
                // Rounds to six decimal places on read, so 1.23456789 reads as 1.234568, while the
                // stored value stays unrounded.
                return Math.Round(_dTime, 6);
            }
            set
            {
                _dTime = value;
            }
        }

        public virtual bool isErrorFrame
        {
            get
            {
                return _errorFrame;
            }
            set
            {
                _errorFrame = value;

                // Dlc always:=0 for ErrorFrames
                if (_errorFrame == true)
                {
                    // Writes the field rather than Dlc, so the payload array keeps its size while
                    // ToString prints no data bytes.
                    _uiDlc = 0;
                }
            }
        }

        public virtual uint CanId_32bit
        {
            get
            {
                return _canId_32bit;
            }
            set
            {
                _canId_32bit = value;
            }
        }

        public virtual uint CanId_29bit
        {
            get
            {
                // Masks off the top three bits, so a stored 0x80000123 reads as 0x123.
                return _canId_32bit & 0x1fffffff;
            }
            set
            {
                // Keeps the top three bits, the extended flag among them, and ORs the new value
                // in: with 0x80000123 stored, setting 0x456 gives 0x80000456.
                _canId_32bit &= 0xE0000000;
                _canId_32bit |= value;
            }
        }

        public string MessageName
        {
            get
            {
                return _MessageName;
            }
            set
            {
                _MessageName = value;
            }
        }

        public virtual bool isExtended
        {
            get
            {
                // Bit 31 of the packed identifier is the extended-frame flag; setting or clearing
                // it leaves the low 29 bits untouched.
                if ((_canId_32bit & 0x80000000) == 0x80000000)
                    return true;

                return false;
            }
            set
            {
                if (value == true)
                    _canId_32bit |= 0x80000000;
                else
                    _canId_32bit &= 0x7fffffff;
            }
        }

        /// <summary>
        /// CanChip Software channel
        /// </summary>
        public virtual int SoftwareChannel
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

        public virtual bool isRemoteFrame
        {
            get
            {
                return _isRemoteTransmissionRequest;
            }
            set
            {
                _isRemoteTransmissionRequest = value;
            }
        }

        public virtual bool isFDChannel
        {
            get
            {
                return _isFDChannel;
            }
            set
            {
                _isFDChannel = value;
            }
        }

        public virtual bool isFDFormatIndicator
        {
            get
            {
                return _isFDFormatIndicator;
            }
            set
            {
                _isFDFormatIndicator = value;
            }
        }

        public virtual bool isBitRateSwitch
        {
            get
            {
                return _isBitRateSwitch;
            }
            set
            {
                _isBitRateSwitch = value;
            }
        }

        public virtual bool isFDErrorStateIndicator
        {
            get
            {
                return _isFDErrorStateIndicator;
            }
            set
            {
                _isFDErrorStateIndicator = value;
            }
        }

        public bool IsPlayback
        {
            get
            {
                return _isPlayback;
            }
            set
            {
                _isPlayback = value;
            }
        }

        public bool IsTx
        {
            get
            {
                return _isTx;
            }
            set
            {
                _isTx = value;
            }
        }

        public String TXRX
        {
            get
            {
                return _txrx;
            }
            set
            {
                // The comparison ignores case, so "tx" or "TX" sets IsTx and any other text clears
                // it. Null is stored without touching IsTx.
                if (value != null)
                {
                    if (value.ToLower().Equals("tx"))
                    {
                        IsTx = true;
                    }
                    else
                    {
                        IsTx = false;
                    }
                }
                _txrx = value;
            }
        }

        public void Copy(CanMessageData inValue)
        {
            // The new array is sized to the source before ClearData, so ClearData zeroes it and
            // CopyTo has room for every source byte.
            CanData = new Byte[inValue.CanData.Length];
            ClearData();
            _softwareChannel = inValue.SoftwareChannel;
            inValue.CanData.CopyTo(CanData, 0);
            _canId_32bit = inValue.CanId_32bit;
            // Reads the rounded Time, so the copy holds at most six decimals.
            _dTime = inValue.Time;
            _errorFrame = inValue.isErrorFrame;
            _isDefinedInDataBase = inValue.isDefinedInDataBase;
            _isExpanded = inValue.isExpanded;
            isRemoteFrame = inValue.isRemoteFrame;
            _isRemoteTransmissionRequest = inValue.isRemoteFrame;
            _isFDChannel = inValue.isFDChannel;
            _isFDFormatIndicator = inValue.isFDFormatIndicator;
            _isBitRateSwitch = inValue.isBitRateSwitch;
            _isFDErrorStateIndicator = inValue.isFDErrorStateIndicator;
            _lower = inValue.Lower;
            _timeWhenArrived = inValue._timeWhenArrived;
            MessageName = inValue.MessageName;
            // Dlc is written to the field after the bytes are copied, so the Dlc setter cannot
            // replace them.
            _uiDlc = inValue.Dlc;
            _upper = inValue.Upper;
            // TXRX derives IsTx from the text, and the next line then overwrites IsTx with the
            // source's own flag, so both match the source.
            TXRX = inValue._txrx;
            _isTx = inValue._isTx;
            _isInternal = inValue._isInternal;
            _stopSend = inValue._stopSend;
            _isPlayback = inValue._isPlayback;
        }
        public override string ToString()
        {
            // Prints the identifier in decimal with its flag bits, then Dlc bytes and the
            // unrounded time. For example, ID 291 marked "Tx" with Dlc 2, data {1,2} and time 0.5
            // gives "ID: 291, Tx, Data: 1 2 , ts: 0.5".
            string data = "ID: " + CanId_32bit.ToString() + ", " + _txrx + ", Data: ";
            for (uint i = 0; i < _uiDlc; i++)
            {
                data = data + _canData[i].ToString() + " ";
            }
            data = data + ", ts: " + _dTime.ToString();
            return data;
        }

    }
}
