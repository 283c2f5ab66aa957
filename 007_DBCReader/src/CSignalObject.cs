/*
 * Describes one signal of a CAN message: its bit position and length, byte order, value type,
 * scaling factor and offset, range and unit. It also holds multiplexing flags, a table of value
 * descriptions and free-form attributes. CDBCReader creates each signal through the full
 * constructor, sorts signals with CompareTo, and fills in descriptions, comments and attributes
 * from later statements. Several properties are aliases over one field, so writing through either
 * name changes both.
 */
using System;
using System.Collections.Generic;

namespace DBCReader
{
    public class CSignalObject : IComparable<CSignalObject>
    {
        /// <summary>
        /// Maps a raw value to its description text, ordered by value; the index getters below
        /// follow that order.
        /// </summary>
        protected SortedList<long, String> _SignalValuesDesc = new SortedList<long, String>();
        /// <summary>
        /// Values 0 and 1 come from the '-' or '+' sign on the signal line; 2 and 3 come from
        /// SIG_VALTYPE_ codes 1 and 2.
        /// </summary>
        private int _dataType;
        /// <summary>
        /// 1 when the byte-order digit is '1', otherwise 0.
        /// </summary>
        private int _iFormat;
        private string _strMode;
        private double _dMinimum;
        private double _dMaximum;
        private string _strSignalName;
        private int _iStartBit;
        private int _iLength;
        private double _dOffset;
        private double _dFactor;
        private string _strUnit;
        private string _strSignalComment;
        private bool _bMultiplexed;
        private bool _bMultiPlextor;
        private UInt32 _iMultiplexedvalue;
        private int _iModeStartByte;
        private int _iModeLength;
        /// <summary>
        /// A reference to the message's multiplexor signal, shared rather than owned; CDBCReader
        /// sets it in setMultiplexor.
        /// </summary>
        private CSignalObject _MultiPlexerSignal;
        /// <summary>
        /// Maps attribute names to value text; it is written by BA_ lines that target this signal.
        /// </summary>
        public SortedList<String, String> _Attributes = new SortedList<string, string>();
        private string _sendingNodeName;

        public CSignalObject()
        {

        }
        /// <summary>
        /// Value descriptions and attributes are copied entry by entry into new lists. The
        /// multiplexor reference is copied as is, so a copied signal still refers to the source
        /// message's multiplexor object.
        /// </summary>
        public CSignalObject(CSignalObject orginal)
        {
            _SignalValuesDesc = new SortedList<long, string>();
            this._bMultiplexed = orginal._bMultiplexed;
            this._bMultiPlextor = orginal._bMultiPlextor;
            this._dFactor = orginal._dFactor;
            this._dMaximum = orginal._dMaximum;
            this._dMinimum = orginal._dMinimum;
            this._dOffset = orginal._dOffset;
            this._iFormat = orginal._iFormat;
            this._iLength = orginal._iLength;
            this._iModeLength = orginal._iModeLength;
            this._iModeStartByte = orginal._iModeStartByte;
            this._iMultiplexedvalue = orginal._iMultiplexedvalue;
            this._iStartBit = orginal._iStartBit;
            this.DataType = orginal.DataType;
            this._MultiPlexerSignal = orginal._MultiPlexerSignal;
            this._strMode = orginal._strMode;
            this._strSignalComment = orginal._strSignalComment;
            this._strSignalName = orginal._strSignalName;
            this._strUnit = orginal._strUnit;
            this.MultiplexorSignal = orginal.MultiplexorSignal;
            this.SendingNodeName = orginal.SendingNodeName;
            for (int i = 0; i < orginal._SignalValuesDesc.Count; i++)
            {
                this._SignalValuesDesc.Add(orginal._SignalValuesDesc.Keys[i], orginal._SignalValuesDesc.Values[i]);

            }
            for (int i = 0; i < orginal._Attributes.Count; i++)
            {
                this._Attributes.Add(orginal._Attributes.Keys[i], orginal._Attributes.Values[i]);
            }
        }


        public SortedList<long, String> SignalValueDesc
        {
            get { return _SignalValuesDesc; }
            set { _SignalValuesDesc = value; }
        }

        /// <summary>
        /// The last argument receives the receiver text from the signal line; it is stored in the
        /// field shared by SendingNodeName and SourceNode.
        /// </summary>
        public CSignalObject(int dataType, int iFormat, double dMinimum, double dMaximum, string strSignalName, int iStartBit, int iLength, double dOffset, double dFactor, string strUnit, bool bMultiplexed, bool bMultiplexor, UInt32 iMultiplexorValue,string sendingNodeName)
        {
            this.DataType = dataType;
            this.iFormat = iFormat;
            this.dMinimum = dMinimum;
            this.dMaximum = dMaximum;
            this.strSignalName = strSignalName;
            this.iStartBit = iStartBit;
            this.iLength = iLength;
            this.dOffset = dOffset;
            this.dFactor = dFactor;
            this.strUnit = strUnit;
            this.isMultiplexed = bMultiplexed;
            this.isMultiPlextor = bMultiplexor;
            this.MultiplexorValue = iMultiplexorValue;
            this.SendingNodeName = sendingNodeName;

        }

        /// <summary>
        /// Orders by start bit only, so two signals with the same start bit compare equal and
        /// List.Sort may place them in either order; null sorts first.
        /// </summary>
        public int CompareTo(CSignalObject otherObject)
        {
            if (otherObject == null)
                return 1;
            else
            return this._iStartBit.CompareTo(otherObject._iStartBit);
        }
        public String SendingNodeName
        {
            get { return _sendingNodeName; }
            set { _sendingNodeName = value; }
        }

        /// <summary>
        /// Reads and writes the same field as SendingNodeName.
        /// </summary>
        public String SourceNode
        {
            get { return _sendingNodeName; }
            set { _sendingNodeName = value; }
        }

        public int DataType
        {
            get { return _dataType; }
            set { _dataType = value; }
        }

        public int iFormat
        {
            get { return _iFormat; }
            set { _iFormat = value; }
        }

        public double dMinimum
        {
            get { return _dMinimum; }
            set { _dMinimum = value; }
        }

        public double dMaximum
        {
            get { return _dMaximum; }
            set { _dMaximum = value; }
        }

        public String strSignalName
        {
            get { return _strSignalName; }
            set { _strSignalName = value; }
        }

        /// <summary>
        /// Reads and writes the same field as strSignalName.
        /// </summary>
        public String SignalName
        {
            get { return _strSignalName; }
            set { _strSignalName = value; }
        }

        public int iStartBit
        {
            get { return _iStartBit; }
            set { _iStartBit = value; }
        }

        public int iLength
        {
            get { return _iLength; }
            set { _iLength = value; }
        }

        public double dOffset
        {
            get { return _dOffset; }
            set { _dOffset = value; }
        }

        public double dFactor
        {
            get { return _dFactor; }
            set { _dFactor = value; }
        }

        public String strUnit
        {
            get { return _strUnit; }
            set { _strUnit = value; }
        }

        public String strSignalComment
        {
            get { return _strSignalComment; }
            set { _strSignalComment = value; }
        }

        public bool isMultiplexed
        {
            get { return _bMultiplexed; }
            set { _bMultiplexed = value; }
        }

        public bool isMultiPlextor
        {
            get { return _bMultiPlextor; }
            set { _bMultiPlextor = value; }
        }

        /// <summary>
        /// Taken from an "mN" marker, so m2 gives 2; it is 0 for signals that are not multiplexed.
        /// </summary>
        public UInt32 MultiplexorValue
        {
            get { return _iMultiplexedvalue; }
            set { _iMultiplexedvalue = value; }
        }

        public CSignalObject MultiplexorSignal
        {
            get { return _MultiPlexerSignal; }
            set { _MultiPlexerSignal = value; }
        }
        /// <summary>
        /// A value already in the table is ignored through the empty catch, so its first
        /// description is kept.
        /// </summary>
        public void addSignalObjectValues(int signalId, string signalValue)
        {
            try
            {
                _SignalValuesDesc.Add(signalId, signalValue);
            }
            catch (Exception)
            {
            }

        }

        /// <summary>
        /// i indexes the values in ascending key order; an out-of-range index throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        public string getSignalValueAtIndex(int i)
        {
            return _SignalValuesDesc.Values[i];
        }

        public long getSignalKeyAtIndex(int i)
        {
            return _SignalValuesDesc.Keys[i];
        }

        public int getSignalValueCount()
        {
            return _SignalValuesDesc.Count;
        }
    }
}
