/*
 * Keeps display state for decoded CAN signals and defines a set of comparable key types for
 * ordering received frames. CDataSignalItem copies a database signal definition into the inherited
 * CSignalObject fields and stores the last eight data bytes. It formats those bytes through a
 * DataPresenter, which DisplayType chooses. Each *Key class holds the same frame attributes (error
 * flag, 32-bit id, channel, direction and mostly a multiplexor value) plus one leading field. Its
 * CompareTo sorts by that field first, so sorting a collection of one key type gives one ordering.
 * In every key, error frames sort ahead of ordinary frames once the fields compared before the
 * error flag are equal.
 */
using System;
using System.Collections.Generic;
using NSDataPresenter;
using CANLib;
using DBCReader;
using CanCommon;

namespace GUILib
{
    /// <summary>
    /// Signal definition plus live display state: the inherited CSignalObject fields describe where
    /// the signal sits in the frame, and this class adds the frame identity, the raw bytes and the
    /// presenter that turns them into text.
    /// </summary>
    public class CDataSignalItem : CSignalObject
    {
        private string _shortName;
        private int _timeToLive;
        /// <summary>
        /// Starts true in the full constructor and is carried over by the copy constructor; this
        /// class never sets it false itself.
        /// </summary>
        private bool _isUndefined;
        private bool _FirstDataValue;
        private int _databaseAssignedChannel;
        /// <summary>
        /// Starts at 0 and is only changed through ArriveTime.
        /// </summary>
        private int _arriveTime;
        private uint _canId_32bit;
        /// <summary>
        /// Fixed at eight bytes; SetNewData and ClearData both work on exactly these eight entries.
        /// </summary>
        private byte[] _data = new byte[8];
        /// <summary>
        /// Replaced with a new instance each time DisplayType is assigned, so it always matches the
        /// last format chosen.
        /// </summary>
        private NSDataPresenter.DataPresenter _dataPresenter;

        /// <summary>
        /// Builds an item from one database signal. The DisplayType assignment must come before the
        /// last statement, because that setter is what creates the presenter the last statement
        /// writes to.
        /// </summary>
        public CDataSignalItem(
            uint CanId_32bit,
            string FullName,
            string signalName,
            string ShortName,
            int StartBit,
            int ByteOrder,
            ValueFormats displayType,
            int Length,
            string Unit,
            double Factor,
            double Offset,
            int DatabaseAssignedToChannel,
            DataTypes dataType,
            UInt32 MultiPlextorMode,
            bool isMULTIPLEXED,
            double Min,
            double Max,
            string UniqueId,
            int TimeToLive,
            CSignalObject multiPlexorSignal,
            SortedList<long, string> signalValueDesc,
            string sendingNodeName)
        {
            // The item gets its own list here, and the loop below fills it entry by entry from the
            // caller's list.
            SignalValueDesc = new SortedList<long, string>();

            _canId_32bit = CanId_32bit;
            _timeToLive = TimeToLive;
            _isUndefined = true;
            _arriveTime = 0;
            _databaseAssignedChannel = DatabaseAssignedToChannel;
            // Creates _dataPresenter; an unsupported format throws DataPresenterException here,
            // before any later field is set.
            DisplayType = displayType;
            _shortName = ShortName;
            SourceNode = sendingNodeName;
            dFactor = Factor;
            dMaximum = Max;
            dMinimum = Min;
            dOffset = Offset;
            iLength = Length;
            isMultiplexed = isMULTIPLEXED;
            isMultiPlextor = false; //This signal can't be a multplextor
            iStartBit = StartBit;
            MultiplexorValue = MultiPlextorMode;
            MultiplexorSignal = multiPlexorSignal;
            SignalName = signalName;
            strUnit = Unit;
            iFormat = ByteOrder;
            // The DataTypes enum value is stored as its integer value.
            DataType = (int)dataType;

            // Copies by index through Keys and Values; because the source is also a SortedList,
            // the keys are unique and Add cannot hit a duplicate.
            for (int i = 0; i < signalValueDesc.Count; i++)
            {
                SignalValueDesc.Add(signalValueDesc.Keys[i], signalValueDesc.Values[i]);
            }

            // The presenter is given the list passed in, not the copy built above, so later
            // changes to the caller's list are seen by the presenter but not by SignalValueDesc.
            _dataPresenter.SignalValueDesc = signalValueDesc;
        }

        public string ShortName
        {
            get { return _shortName; }
            set { _shortName = value; }
        }

        /// <summary>
        /// Copy constructor. The base copy runs first, then the display-specific fields are copied
        /// through their properties.
        /// </summary>
        public CDataSignalItem(CDataSignalItem obj) : base((CSignalObject)obj)
        {
            TimeToLive = obj.TimeToLive;
            // Assigning DisplayType creates a new presenter of the same kind, so the two items do
            // not share one.
            DisplayType = obj.DisplayType;
            _shortName = obj._shortName;
            SourceNode = obj.SourceNode;
            // _data and FirstDataValue are not copied, so the new item starts with eight zero
            // bytes and FirstDataValue false.
            isUndefined = obj.isUndefined;
            DatabaseAssignChannel = obj.DatabaseAssignChannel;
            ArriveTime = obj.ArriveTime;
            canId_32bit = obj.canId_32bit;

            // Reads entries from obj._SignalValuesDesc and adds them through this item's
            // SignalValueDesc.
            for (int i = 0; i < obj._SignalValuesDesc.Count; i++)
            {
                SignalValueDesc.Add(obj._SignalValuesDesc.Keys[i], obj._SignalValuesDesc.Values[i]);
            }

            // As in the other constructor, the presenter receives the source list itself rather
            // than the copied entries.
            _dataPresenter.SignalValueDesc = obj._SignalValuesDesc;
        }

        public int TimeToLive
        {
            get { return _timeToLive; }
            set { _timeToLive = value; }
        }

        public bool isUndefined
        {
            get { return _isUndefined; }
            set { _isUndefined = value; }
        }

        public bool FirstDataValue
        {
            get { return _FirstDataValue; }
            set { _FirstDataValue = value; }
        }

        public int DatabaseAssignChannel
        {
            get { return _databaseAssignedChannel; }
            set { _databaseAssignedChannel = value; }
        }

        public int ArriveTime
        {
            get { return _arriveTime; }
            set { _arriveTime = value; }
        }

        /// <summary>
        /// Copies exactly the first eight bytes of p. An array shorter than eight throws
        /// IndexOutOfRangeException partway through, leaving the earlier bytes already replaced;
        /// longer arrays are cut to eight.
        /// </summary>
        public void SetNewData(byte[] p)
        {
            for (int i = 0; i < 8; i++)
            {
                _data[i] = (byte)p[i];
            }
        }

        public uint canId_32bit
        {
            get { return _canId_32bit; }
            set { _canId_32bit = value; }
        }
        
        /// <summary>
        /// Formats the stored bytes with the invariant culture, so the output does not change with
        /// the machine's regional settings.
        /// </summary>
        internal string GetPrintableValue()
        {
            return _dataPresenter.GetDataPresentated(this, _data, System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Zeros all eight stored bytes.
        /// </summary>
        internal void ClearData()
        {
            for (int i = 0; i < 8; i++)
            {
                _data[i] = 0;
            }
        }

        /// <summary>
        /// Builds a dotted text identity from five fields. For example, ShortName "ENG", channel 1,
        /// SignalName "Speed", id 256 and multiplexor value 0 give "ENG.1.Speed.256.0".
        /// </summary>
        public string Key
        {
            get
            {
                
                return string.Format("{0}.{1}.{2}.{3}.{4}", ShortName, _databaseAssignedChannel, SignalName, canId_32bit, MultiplexorValue);
            }
        }

        /// <summary>
        /// Maps the presenter's runtime type back to the enum, testing the four presenter types in
        /// a fixed order.
        /// </summary>
        public CANLib.ValueFormats DisplayType
        {            
            get
            {
                if (this._dataPresenter is DataPresenterPhysical)
                    return CANLib.ValueFormats.Physical;
                if (this._dataPresenter is DataPresenterRawDecimal)
                    return CANLib.ValueFormats.RawDecimal;
                if (this._dataPresenter is DataPresenterRawHEX)
                    return CANLib.ValueFormats.RawHEX;
                if (this._dataPresenter is DataPresenterSymbolic)
                    return CANLib.ValueFormats.Symbolic;
                // Reached when the presenter is null (for example after a failed set) or of
                // another type, so the getter then reports Physical.
                return CANLib.ValueFormats.Physical;
            }
            set
            {
                // The old presenter is dropped first, so if the value is not one of the four
                // handled formats, the exception leaves the presenter null.
                _dataPresenter = null;
                if (value == CANLib.ValueFormats.Physical)
                    _dataPresenter = new DataPresenterPhysical();
                else if (value == CANLib.ValueFormats.RawDecimal)
                    _dataPresenter = new DataPresenterRawDecimal();
                else if (value == CANLib.ValueFormats.RawHEX)
                    _dataPresenter = new DataPresenterRawHEX();
                else if (value == CANLib.ValueFormats.Symbolic)
                    _dataPresenter = new DataPresenterSymbolic();
                else
                    throw new DataPresenterException("Not implemented presenter. Value:" + value.ToString());
            }
        }

        
    }


    /// <summary>
    /// Sort key whose leading field is the channel.
    /// </summary>
    public class ChannelKey : IComparable
    {
        uint _id_32bit;
        int _chn;
        /// <summary>
        /// Not set by either constructor and not used in CompareTo; it changes only through DLC.
        /// </summary>
        uint _dlc;
        bool _dirIsTx;
        uint _muxVal;
        bool _isErrorFrame;

        public ChannelKey()
        {
        }

        public ChannelKey(bool isErrorFrame, uint id_32bit, int chn, bool dirIsTx, uint muxVal)
        {
            this._isErrorFrame = isErrorFrame;
            this._id_32bit = id_32bit;
            this._chn = chn;
            this._dirIsTx = dirIsTx;
            this._muxVal = muxVal;
        }

        public uint ID_32bit
        {
            get { return _id_32bit; }
            set { _id_32bit = value; }
        }

        public int CHANNEL
        {
            get { return _chn; }
            set { _chn = value; }
        }

        public uint DLC
        {
            get { return _dlc; }
            set { _dlc = value; }
        }

        public bool DIRECTION
        {
            get { return _dirIsTx; }
            set { _dirIsTx = value; }
        }

        public uint MUX_VALUE
        {
            get { return _muxVal; }
            set { _muxVal = value; }
        }

        public bool ISERRORFRAME
        {
            get { return _isErrorFrame; }
            set { _isErrorFrame = value; }
        }

        /// <summary>
        /// obj must be a non-null ChannelKey; any other type fails the cast with
        /// InvalidCastException.
        /// </summary>
        public int CompareTo(object obj)
        {
            int retVal;
            ChannelKey pCmpKey = (ChannelKey)obj;

            // SORTERING PAA KANAL
            retVal = _chn.CompareTo(pCmpKey.CHANNEL);
            // The two negations cancel for the channel, so channels sort ascending. Example:
            // channel 1 against 2 gives -1, negated to 1, the error check is skipped, negated back
            // to -1. Only the error-flag result is negated once.
            retVal = -retVal;
            if (retVal == 0)
            {
                // bool compares false below true; after the negation on the next line, an error
                // frame (true) sorts before an ordinary frame.
                retVal = _isErrorFrame.CompareTo(pCmpKey.ISERRORFRAME);
            }
            retVal = -retVal;
            if (retVal == 0)
            {
                // The remaining ties are broken ascending by id, then multiplexor value, then
                // direction, with non-Tx (false) before Tx.
                retVal = _id_32bit.CompareTo(pCmpKey.ID_32bit);
            }        
            if (retVal == 0)
            {
                retVal = _muxVal.CompareTo(pCmpKey.MUX_VALUE);
            }
            if (retVal == 0)
            {
                retVal = _dirIsTx.CompareTo(pCmpKey.DIRECTION);
            }
            return retVal;
        }
    }

    /// <summary>
    /// Sort key whose leading field is a count.
    /// </summary>
    public class CountKey : IComparable
    {
        uint _id_32bit;
        int _chn;
        int _count;
        bool _dirIsTx;
        uint _muxVal;
        bool _isErrorFrame;

        public CountKey()
        {
        }

        public CountKey(bool isErrorFrame, uint id_32bit, int chn, int count, bool dirIsTx, uint muxVal)
        {
            this._id_32bit = id_32bit;
            this._chn = chn;
            this._count = count;
            this._dirIsTx = dirIsTx;
            this._muxVal = muxVal;
            this._isErrorFrame = isErrorFrame;
        }

        public uint ID_32bit
        {
            get { return _id_32bit; }
            set { _id_32bit = value; }
        }

        public int CHANNEL
        {
            get { return _chn; }
            set { _chn = value; }
        }

        public int COUNT
        {
            get { return _count; }
            set { _count = value; }
        }

        public bool DIRECTION
        {
            get { return _dirIsTx; }
            set { _dirIsTx = value; }
        }

        public uint MUX_VALUE
        {
            get { return _muxVal; }
            set { _muxVal = value; }
        }

        public bool ISERRORFRAME
        {
            get { return _isErrorFrame; }
            set { _isErrorFrame = value; }
        }

        /// <summary>
        /// obj must be a non-null CountKey, or the cast fails.
        /// </summary>
        public int CompareTo(object obj)
        {
            int retVal;
            CountKey pCmpKey = (CountKey)obj;

            // SORTERING PAA ANTAL
            retVal = _count.CompareTo(pCmpKey.COUNT);
            // As in ChannelKey, the count is negated twice and so sorts ascending, while the error
            // flag is negated once so error frames come first. Example: count 5 against 3 gives 1,
            // then -1, then 1 again, so 3 sorts first.
            retVal = -retVal;
            if (retVal == 0)
            {
                retVal = _isErrorFrame.CompareTo(pCmpKey.ISERRORFRAME);
            }
            retVal = -retVal;
            if (retVal == 0)
            {
                // Ties are then broken ascending by id, multiplexor value, channel and finally
                // direction.
                retVal = _id_32bit.CompareTo(pCmpKey.ID_32bit);
            }
            if (retVal == 0)
            {
                retVal = _muxVal.CompareTo(pCmpKey.MUX_VALUE);
            }
            if (retVal == 0)
            {
                retVal = _chn.CompareTo(pCmpKey.CHANNEL);
            }
            if (retVal == 0)
            {
                retVal = _dirIsTx.CompareTo(pCmpKey.DIRECTION);
            }
            return retVal;
        }
    }

    /// <summary>
    /// Sort key whose leading field is the frame's data bytes; it has no multiplexor value.
    /// </summary>
    public class DataKey : IComparable
    {
        uint _id_32bit;
        int _chn;
        uint _dlc;
        byte[] _data;
        bool _dirIsTx;
        bool _isErrorFrame;

        public DataKey()
        {
        }

        public DataKey(bool isErrorFrame, uint id_32bit, int chn, uint dlc, byte[] data, bool dirIsTx)
        {
            this._id_32bit = id_32bit;
            this._chn = chn;
            this._dlc = dlc;
            // Copies the caller's array, so later changes to it do not move this key within a
            // sorted collection.
            this._data = new byte[data.Length];
            data.CopyTo(this._data,0);
            this._dirIsTx = dirIsTx;
            this._isErrorFrame = isErrorFrame;
        }

        public uint ID_32bit
        {
            get { return _id_32bit; }
            set { _id_32bit = value; }
        }

        public int CHANNEL
        {
            get { return _chn; }
            set { _chn = value; }
        }

        public uint DLC
        {
            get { return _dlc; }
            set { _dlc = value; }
        }

        public byte[] DATA
        {
            get { return _data; }
            set { _data = value; }
        }

        public bool DIRECTION
        {
            get { return _dirIsTx; }
            set { _dirIsTx = value; }
        }

        public bool ISERRORFRAME
        {
            get { return _isErrorFrame; }
            set { _isErrorFrame = value; }
        }

        /// <summary>
        /// obj must be a non-null DataKey, or the cast fails.
        /// </summary>
        public int CompareTo(object obj)
        {
            int retVal;
            DataKey pCmpKey = (DataKey)obj;

            // SORTERING PAA DATA
            retVal=_isErrorFrame.CompareTo(pCmpKey.ISERRORFRAME);
            // Error frames come first; the data bytes are compared only when both keys have the
            // same error flag.
            retVal = -retVal;
            if (retVal == 0)
            { 
                // Compares bytes up to the smaller of the two DLC values and returns at the first
                // difference. Example: {0x10,0x20} against {0x10,0x30}, both with DLC 2, returns
                // -1 at index 1.
                uint shortestLenght=(_dlc<pCmpKey.DLC)? _dlc:pCmpKey.DLC;
                for(int i=0; i<shortestLenght; ++i)
                {
                    if (_data[i]< pCmpKey._data[i])
                        return -1;
                    	        
                    if (_data[i] > pCmpKey._data[i])
                        return 1;
                }
            }
            if (retVal == 0)
            {
                // Reached when the shared bytes are equal, so the shorter DLC sorts first; for
                // example DLC 2 before DLC 3 with the same first two bytes.
                retVal = _dlc.CompareTo(pCmpKey.DLC);
            }
            if (retVal == 0)
            {
                // Ties are broken ascending by id, channel and direction.
                retVal = _id_32bit.CompareTo(pCmpKey.ID_32bit);
            }
            if (retVal == 0)
            {
                retVal = _chn.CompareTo(pCmpKey.CHANNEL);
            }
            if (retVal == 0)
            {
                retVal = _dirIsTx.CompareTo(pCmpKey.DIRECTION);
            }
            return retVal;
        }
    }

    /// <summary>
    /// Sort key whose leading field is the time between frames, held as a double.
    /// </summary>
    public class DeltaTimeKey : IComparable
    {
        uint _id_32bit;
        int _chn;
        double _deltaTime;
        bool _dirIsTx;
        uint _muxVal;
        bool _isErrorFrame;

        public DeltaTimeKey()
        {
        }

        public DeltaTimeKey(bool isErrorFrame, uint id_32bit, int chn, double deltaTime, bool dirIsTx, uint muxVal)
        {
            this._id_32bit = id_32bit;
            this._chn = chn;
            this._deltaTime = deltaTime;
            this._dirIsTx = dirIsTx;
            this._muxVal = muxVal;
            this._isErrorFrame = isErrorFrame;
        }

        public uint ID_32bit
        {
            get { return _id_32bit; }
            set { _id_32bit = value; }
        }

        public int CHANNEL
        {
            get { return _chn; }
            set { _chn = value; }
        }

        public double DELTATIME
        {
            get { return _deltaTime; }
            set { _deltaTime = value; }
        }

        public bool DIRECTION
        {
            get { return _dirIsTx; }
            set { _dirIsTx = value; }
        }

        public uint MUX_VALUE
        {
            get { return _muxVal; }
            set { _muxVal = value; }
        }


        public bool ISERRORFRAME
        {
            get { return _isErrorFrame; }
            set { _isErrorFrame = value; }
        }


        /// <summary>
        /// obj must be a non-null DeltaTimeKey, or the cast fails.
        /// </summary>
        public int CompareTo(object obj)
        {
            int retVal;
            DeltaTimeKey pCmpKey = (DeltaTimeKey)obj;

            // SORTERING PAA DELTATID
            retVal = _deltaTime.CompareTo(pCmpKey.DELTATIME);
            // The delta time is negated twice and so sorts ascending, while the error flag is
            // negated once so error frames lead among equal times. Example: 0.5 against 0.1 gives
            // 1, then -1, then 1, so 0.1 comes first.
            retVal = -retVal;
            if (retVal == 0)
            {
                retVal = _isErrorFrame.CompareTo(pCmpKey.ISERRORFRAME);
            }
            retVal = -retVal;
            if (retVal == 0)
            {
                // Ties are broken ascending by id, multiplexor value, channel and direction.
                retVal = _id_32bit.CompareTo(pCmpKey.ID_32bit);
            }
            if (retVal == 0)
            {
                retVal = _muxVal.CompareTo(pCmpKey.MUX_VALUE);
            }
            if (retVal == 0)
            {
                retVal = _chn.CompareTo(pCmpKey.CHANNEL);
            }
            if (retVal == 0)
            {
                retVal = _dirIsTx.CompareTo(pCmpKey.DIRECTION);
            }
            return retVal;
        }
    }

    /// <summary>
    /// Sort key whose leading field is the direction flag.
    /// </summary>
    public class DirKey : IComparable
    {
        uint _id_32bit;
        int _chn;
        /// <summary>
        /// Not set by the constructor and not compared in CompareTo.
        /// </summary>
        uint _dlc;
        bool _dirIsTx;
        uint _muxVal;
        bool _isErrorFrame;

        public DirKey()
        {
        }

        public DirKey(bool isErrorFrame, uint id_32bit, int chn, bool dirIsTx, uint muxVal)
        {
            this._id_32bit = id_32bit;
            this._chn = chn;
            this._dirIsTx = dirIsTx;
            this._muxVal = muxVal;
            this._isErrorFrame = isErrorFrame;
        }

        public uint ID_32bit
        {
            get { return _id_32bit; }
            set { _id_32bit = value; }
        }

        public int CHANNEL
        {
            get { return _chn; }
            set { _chn = value; }
        }

        public uint DLC
        {
            get { return _dlc; }
            set { _dlc = value; }
        }

        public bool DIRECTION
        {
            get { return _dirIsTx; }
            set { _dirIsTx = value; }
        }

        public uint MUX_VALUE
        {
            get { return _muxVal; }
            set { _muxVal = value; }
        }


        public bool ISERRORFRAME
        {
            get { return _isErrorFrame; }
            set { _isErrorFrame = value; }
        }


        /// <summary>
        /// obj must be a non-null DirKey, or the cast fails.
        /// </summary>
        public int CompareTo(object obj)
        {
            int retVal;
            DirKey pCmpKey = (DirKey)obj;

            // SORTERING PAA RIKTNING
            retVal = _dirIsTx.CompareTo(pCmpKey.DIRECTION);
            // Direction is negated twice, so non-Tx (false) sorts before Tx (true). The error flag
            // is negated once, so error frames come first within one direction.
            retVal = -retVal;
            if (retVal == 0)
            {
                retVal = _isErrorFrame.CompareTo(pCmpKey.ISERRORFRAME);
            }
            retVal = -retVal;
            if (retVal == 0)
            {
                // Ties are broken ascending by id, multiplexor value and channel; DLC plays no
                // part.
                retVal = _id_32bit.CompareTo(pCmpKey.ID_32bit);
            }
            if (retVal == 0)
            {
                retVal = _muxVal.CompareTo(pCmpKey.MUX_VALUE);
            }
            if (retVal == 0)
            {
                retVal = _chn.CompareTo(pCmpKey.CHANNEL);
            }
            return retVal;
        }
    }

    /// <summary>
    /// Sort key whose leading field, after the error flag, is the data length code.
    /// </summary>
    public class DlcKey : IComparable
    {
        uint _id_32bit;
        int _chn;
        uint _dlc;
        bool _dirIsTx;
        uint _muxVal;
        bool _isErrorFrame;

        public DlcKey()
        {
        }

        public DlcKey(bool isErrorFrame, uint id_32bit, int chn, uint dlc, bool dirIsTx, uint muxVal)
        {
            this._id_32bit = id_32bit;
            this._chn = chn;
            this._dlc = dlc;
            this._dirIsTx = dirIsTx;
            this._muxVal = muxVal;
            this._isErrorFrame = isErrorFrame;
        }

        public uint ID_32bit
        {
            get { return _id_32bit; }
            set { _id_32bit = value; }
        }

        public int CHANNEL
        {
            get { return _chn; }
            set { _chn = value; }
        }

        public uint DLC
        {
            get { return _dlc; }
            set { _dlc = value; }
        }

        public bool DIRECTION
        {
            get { return _dirIsTx; }
            set { _dirIsTx = value; }
        }

        public uint MUX_VALUE
        {
            get { return _muxVal; }
            set { _muxVal = value; }
        }


        public bool ISERRORFRAME
        {
            get { return _isErrorFrame; }
            set { _isErrorFrame = value; }
        }

        /// <summary>
        /// obj must be a non-null DlcKey, or the cast fails.
        /// </summary>
        public int CompareTo(object obj)
        {
            int retVal;
            DlcKey pCmpKey = (DlcKey)obj;

            // SORTERING PAA DLC

            retVal = _isErrorFrame.CompareTo(pCmpKey.ISERRORFRAME);
            // The error flag is negated once, so every error frame sorts before every ordinary
            // frame regardless of DLC.
            retVal = -retVal;
            if (retVal == 0)
            {
                // Among frames with the same error flag, a smaller DLC sorts first. Ties then fall
                // to id, multiplexor value, channel and direction.
                retVal = _dlc.CompareTo(pCmpKey.DLC);
            }
            if (retVal == 0)
            {
                retVal = _id_32bit.CompareTo(pCmpKey.ID_32bit);
            }
            if (retVal == 0)
            {
                retVal = _muxVal.CompareTo(pCmpKey.MUX_VALUE);
            }
            if (retVal == 0)
            {
                retVal = _chn.CompareTo(pCmpKey.CHANNEL);
            }
            if (retVal == 0)
            {
                retVal = _dirIsTx.CompareTo(pCmpKey.DIRECTION);
            }
            return retVal;
        }
    }

    /// <summary>
    /// Sort key whose leading field, after the error flag, is a flags string.
    /// </summary>
    public class FlgKey : IComparable
    {
        uint _id_32bit;
        int _chn;
        string _flg;
        bool _dirIsTx;
        uint _muxVal;
        bool _isErrorFrame;

        public FlgKey()
        {
        }

        public FlgKey(bool isErrorFrame, uint id_32bit, int chn, string flg, bool dirIsTx, uint muxVal)
        {
            this._id_32bit = id_32bit;
            this._chn = chn;
            this._flg = flg;
            this._dirIsTx = dirIsTx;
            this._muxVal = muxVal;
            this._isErrorFrame = isErrorFrame;
        }

        public uint ID_32bit
        {
            get { return _id_32bit; }
            set { _id_32bit = value; }
        }

        public int CHANNEL
        {
            get { return _chn; }
            set { _chn = value; }
        }

        public string FLAGS
        {
            get { return _flg; }
            set { _flg = value; }
        }

        public bool DIRECTION
        {
            get { return _dirIsTx; }
            set { _dirIsTx = value; }
        }

        public uint MUX_VALUE
        {
            get { return _muxVal; }
            set { _muxVal = value; }
        }

        public bool ISERRORFRAME
        {
            get { return _isErrorFrame; }
            set { _isErrorFrame = value; }
        }
 

        /// <summary>
        /// obj must be a non-null FlgKey, or the cast fails.
        /// </summary>
        public int CompareTo(object obj)
        {
            int retVal;
            FlgKey pCmpKey = (FlgKey)obj;

            // SORTERING PAA FLAGS

            retVal = _isErrorFrame.CompareTo(pCmpKey.ISERRORFRAME);
            // Error frames come first, as the flag comparison is negated once.
            retVal = -retVal;
            if (retVal == 0)
            {
                // Uses string.CompareTo, which is culture-sensitive; a null _flg throws
                // NullReferenceException here, while a null on the other side counts as smaller.
                retVal = _flg.CompareTo(pCmpKey.FLAGS);
            }
            if (retVal == 0)
            {
                // Ties are broken ascending by id, multiplexor value, channel and direction.
                retVal = _id_32bit.CompareTo(pCmpKey.ID_32bit);
            }
            if (retVal == 0)
            {
                retVal = _muxVal.CompareTo(pCmpKey.MUX_VALUE);
            }
            if (retVal == 0)
            {
                retVal = _chn.CompareTo(pCmpKey.CHANNEL);
            }
            if (retVal == 0)
            {
                retVal = _dirIsTx.CompareTo(pCmpKey.DIRECTION);
            }
            return retVal;
        }
    }

    /// <summary>
    /// Sort key whose leading field, after the error flag, is the 32-bit id.
    /// </summary>
    public class IdKey : IComparable
    {
        uint _id_32bit;
        int _chn;
        /// <summary>
        /// Stored and exposed through COUNT but not used when comparing.
        /// </summary>
        int _count;
        bool _dirIsTx;
        uint _muxVal;
        bool _isErrorFrame;

        public IdKey()
        {
        }

        /// <summary>
        /// Sets only the channel; every other field keeps its default of 0 or false.
        /// </summary>
        public IdKey(int chn)
        {
            this._chn = chn;
        }

        /// <summary>
        /// muxVal defaults to 0, so callers with non-multiplexed frames can leave it out.
        /// </summary>
        public IdKey(bool isErrorFrame, uint id_32bit, int chn, int count, bool dirIsTx, uint muxVal = 0)
        {
            this._id_32bit = id_32bit;
            this._chn = chn;
            this._count = count;
            this._dirIsTx = dirIsTx;
            this._muxVal = muxVal;
            this._isErrorFrame = isErrorFrame;
        }

        public uint ID_32bit
        {
            get { return _id_32bit; }
            set { _id_32bit = value; }
        }

        public int CHANNEL
        {
            get { return _chn; }
            set { _chn = value; }
        }

        public int COUNT
        {
            get { return _count; }
            set { _count = value; }
        }

        public bool DIRECTION
        {
            get { return _dirIsTx; }
            set { _dirIsTx = value; }
        }

        public uint MUX_VALUE
        {
            get { return _muxVal; }
            set { _muxVal = value; }
        }

        public bool ISERRORFRAME
        {
            get { return _isErrorFrame; }
            set { _isErrorFrame = value; }
        }
        

        /// <summary>
        /// obj must be a non-null IdKey, or the cast fails.
        /// </summary>
        public int CompareTo(object obj)
        {
            int retVal;
            IdKey pCmpKey = (IdKey)obj;

            // SORTERING PAA ID
            retVal = _isErrorFrame.CompareTo(pCmpKey.ISERRORFRAME);
            // Error frames come first. Then the order is ascending by id, multiplexor value,
            // channel and direction.
            retVal = -retVal;
            if (retVal == 0)
            {
                retVal = _id_32bit.CompareTo(pCmpKey.ID_32bit);
            }
            if (retVal == 0)
            {
                retVal = _muxVal.CompareTo(pCmpKey.MUX_VALUE);
            }
            if (retVal == 0)
            {
                retVal = _chn.CompareTo(pCmpKey.CHANNEL);
            }
            if (retVal == 0)
            {
                retVal = _dirIsTx.CompareTo(pCmpKey.DIRECTION);
            }
            return retVal;
        }
    }

    /// <summary>
    /// Sort key whose leading field is an interpretation string.
    /// </summary>
    public class InterpretationKey : IComparable
    {
        uint _id_32bit;
        int _chn;
        bool _dirIsTx;
        string _interpretation;
        uint _muxVal;
        bool _isErrorFrame;

        public InterpretationKey()
        {
        }

        public InterpretationKey(bool isErrorFrame, uint id_32bit, int chn, bool dirIsTx, string interpretation, uint muxVal)
        {
            this._id_32bit = id_32bit;
            this._chn = chn;
            this._dirIsTx = dirIsTx;
            this._interpretation = interpretation;
            this._muxVal = muxVal;
            this._isErrorFrame = isErrorFrame;
        }

        public uint ID_32bit
        {
            get { return _id_32bit; }
            set { _id_32bit = value; }
        }

        public int CHANNEL
        {
            get { return _chn; }
            set { _chn = value; }
        }

        public bool DIRECTION
        {
            get { return _dirIsTx; }
            set { _dirIsTx = value; }
        }

        public string INTERPRETATION
        {
            get { return _interpretation; }
            set { _interpretation = value; }
        }

        public uint MUX_VALUE
        {
            get { return _muxVal; }
            set { _muxVal = value; }
        }

        public bool ISERRORFRAME
        {
            get { return _isErrorFrame; }
            set { _isErrorFrame = value; }
        }
 

        /// <summary>
        /// obj must be a non-null InterpretationKey, or the cast fails; a null _interpretation
        /// throws on the first comparison.
        /// </summary>
        public int CompareTo(object obj)
        {
            int retVal;
            InterpretationKey pCmpKey = (InterpretationKey)obj;

            // SORTERING PAA INTERPRETATION
            retVal = _interpretation.CompareTo(pCmpKey.INTERPRETATION);
            // The interpretation result is negated twice, so text sorts ascending,
            // culture-sensitive; only the error-flag result is negated once, so error frames lead
            // among equal texts.
            retVal = -retVal;
            if (retVal == 0)
            {
                retVal = _isErrorFrame.CompareTo(pCmpKey.ISERRORFRAME);
            }
            retVal = -retVal;
            if (retVal == 0)
            {
                // Ties are broken ascending by id, multiplexor value, channel and direction.
                retVal = _id_32bit.CompareTo(pCmpKey.ID_32bit);
            }        
            if (retVal == 0)
            {
                retVal = _muxVal.CompareTo(pCmpKey.MUX_VALUE);
            }
            if (retVal == 0)
            {
                retVal = _chn.CompareTo(pCmpKey.CHANNEL);
            }
            if (retVal == 0)
            {
                retVal = _dirIsTx.CompareTo(pCmpKey.DIRECTION);
            }
            return retVal;
        }
    }

    /// <summary>
    /// Sort key whose leading field, after the error flag, is a name string.
    /// </summary>
    public class NameKey : IComparable
    {
        uint _id_32bit;
        int _chn;
        bool _dirIsTx;
        string _name;
        uint _muxVal;
        bool _isErrorFrame;

        public NameKey()
        {
        }

        public NameKey(bool isErrorFrame, uint id_32bit, int chn, bool dirIsTx, string name, uint muxVal)
        {
            this._id_32bit = id_32bit;
            this._chn = chn;
            this._dirIsTx = dirIsTx;
            this._name = name;
            this._muxVal = muxVal;
            this._isErrorFrame = isErrorFrame;
        }

        public uint ID_32bit
        {
            get { return _id_32bit; }
            set { _id_32bit = value; }
        }

        public int CHANNEL
        {
            get { return _chn; }
            set { _chn = value; }
        }

        public bool DIRECTION
        {
            get { return _dirIsTx; }
            set { _dirIsTx = value; }
        }

        public string NAME
        {
            get { return _name; }
            set { _name = value; }
        }

        public uint MUX_VALUE
        {
            get { return _muxVal; }
            set { _muxVal = value; }
        }

        public bool ISERRORFRAME
        {
            get { return _isErrorFrame; }
            set { _isErrorFrame = value; }
        }

        /// <summary>
        /// obj must be a non-null NameKey, or the cast fails.
        /// </summary>
        public int CompareTo(object obj)
        {
            int retVal;
            NameKey pCmpKey = (NameKey)obj;

            // SORTERING PAA NAME
            retVal = _isErrorFrame.CompareTo(pCmpKey.ISERRORFRAME);
            // Error frames sort before all ordinary frames, whatever their names.
            retVal = -retVal;
            if (retVal == 0)
            {
                // Culture-sensitive string comparison; a null _name throws NullReferenceException
                // here.
                retVal = _name.CompareTo(pCmpKey.NAME);
            }        
            if (retVal == 0)
            {
                // Ties are broken ascending by id, multiplexor value, channel and direction.
                retVal = _id_32bit.CompareTo(pCmpKey.ID_32bit);
            }        
            if (retVal == 0)
            {
                retVal = _muxVal.CompareTo(pCmpKey.MUX_VALUE);
            }
            if (retVal == 0)
            {
                retVal = _chn.CompareTo(pCmpKey.CHANNEL);
            }
            if (retVal == 0)
            {
                retVal = _dirIsTx.CompareTo(pCmpKey.DIRECTION);
            }
            return retVal;
        }
    }
}
