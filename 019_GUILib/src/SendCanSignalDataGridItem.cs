/*
 * Wraps a CAN signal definition together with a byte buffer for its message data. It converts
 * between that buffer and text through three presenters: physical, raw hex and raw decimal. A
 * value is read by having a presenter render the buffer. A value is written by having a presenter
 * encode text back into the buffer, after which SignalDataValueChanged is raised. ValueType maps
 * the signal's data type code and bit length to a .NET type.
 */
using System;
using System.Collections.Generic;
using DBCReader;
using CanCommon;
using System.Globalization;
using System.Runtime.Remoting.Messaging;
using NSDataPresenter;

namespace GUILib
{
    public class SendCanSignalDataGridItem : CSignalObject
    {
        public DataPresenterPhysical _dataPresenterPhysical;
        public DataPresenter _dataPresenterRawHex;
        public DataPresenter _dataPresenterRawDec;
        /// <summary>
        /// Message bytes, sized to the DLC at construction; every value property reads or writes
        /// through this buffer.
        /// </summary>
        private byte[] _data;
        public event SignalDataValueChangedDelegate SignalDataValueChanged;

        public SendCanSignalDataGridItem(uint canMessageDLC)
        {
            _data = new byte[canMessageDLC];
            if(null == _dataPresenterPhysical)
            {
                _dataPresenterPhysical = new DataPresenterPhysical(this);
            }
            if (null == _dataPresenterRawHex)
            {
                _dataPresenterRawHex = new DataPresenterRawHEX(this);
            }
            if (null == _dataPresenterRawDec)
            {
                _dataPresenterRawDec = new DataPresenterRawDecimal(this);
            }
        }
        /// <summary>
        /// Takes the signal definition from org through the base constructor, then sets up the same
        /// buffer and presenters as the other constructor.
        /// </summary>
        public SendCanSignalDataGridItem(CSignalObject org, uint canMessageDLC)
            : base(org)
        {
            _data = new byte[canMessageDLC];
            if(null == _dataPresenterPhysical)
            {
                _dataPresenterPhysical = new DataPresenterPhysical(this);
            }
            if (null == _dataPresenterRawHex)
            {
                _dataPresenterRawHex = new DataPresenterRawHEX(this);
            }
            if (null == _dataPresenterRawDec)
            {
                _dataPresenterRawDec = new DataPresenterRawDecimal(this);
            }
        }

        /// <summary>
        /// Grows the buffer only when the incoming data is longer. Shorter data overwrites just the
        /// leading bytes: an 8-byte buffer given 4 bytes has bytes 0–3 replaced and bytes 4–7 kept.
        /// </summary>
        public void UdateData(byte[] data)
        {
            if (data.Length > _data.Length)
            {
                _data = new byte[data.Length];
            }
            data.CopyTo(_data, 0);
        }
        public string PhysValueString
        {
            get
            {
                if(null != _dataPresenterPhysical)
                {
                    // Renders with the current culture, so decimal separators follow the user's
                    // locale; the setter parses with the same culture.
                    return _dataPresenterPhysical.GetDataPresentated(this._data, CultureInfo.CurrentCulture);
                }
                return "0";
            }
            set
            {                
                try
                {
                    // A FormatException from bad text is rethrown as SendGridViewException, and
                    // the change event fires only after a successful encode.
                    _dataPresenterPhysical.GetCanData(ref _data, value, CultureInfo.CurrentCulture);
                    if (null != SignalDataValueChanged) SignalDataValueChanged();
                }
                catch (FormatException ex)
                {
                    throw new SendGridViewException("Invalid value", ex);
                }
            }
        }
        public bool GetCanData(ref byte[] data)
        {
            // Renders this item's raw value as decimal text and encodes it into the caller's
            // buffer, returning the presenter's result.
            return _dataPresenterRawDec.GetCanData(ref data, Convert.ToString(RawValue), CultureInfo.InvariantCulture);            
        }
        public ulong RawValue
        {
            get
            {
                if (null != _dataPresenterRawDec)
                {
                    // The raw value arrives as decimal text and is parsed back to a number;
                    // invariant culture keeps the rendering and the parse in step.
                    return Convert.ToUInt64(_dataPresenterRawDec.GetDataPresentated(_data, CultureInfo.InvariantCulture));
                }
                return 0;
            }
            set
            {
                // Unlike PhysValueString, a parse failure here is not wrapped in
                // SendGridViewException.
                _dataPresenterRawDec.GetCanData(ref _data, Convert.ToString(value), CultureInfo.InvariantCulture);
                if (null != SignalDataValueChanged) SignalDataValueChanged();
            }
        }

        public Type ValueType
        {
            get
            {
                // Codes 3 and 2 give double and float. Code 0 gives signed integers and code 1
                // unsigned ones, choosing the smallest type that holds iLength bits; for example,
                // a 12-bit code 0 signal gives short.
                if (3 == this.DataType)
                {
                    return typeof(double);
                }
                if (2 == this.DataType)
                {
                    return typeof(float);
                }
                if (0 == this.DataType)
                {
                    // Raw value
                    if(iLength <= 8)
                    {
                        return typeof(sbyte);
                    }
                    if(iLength <= 16)
                    {
                        return typeof(short);
                    }
                    if(iLength <= 32)
                    {
                        return typeof(int);
                    }
                    if(iLength <= 64)
                    {
                        return typeof(long);
                    }
                }
                else
                    if (1 == this.DataType)
                {
                    // Raw value
                    if (iLength <= 8)
                    {
                        return typeof(byte);
                    }
                    if (iLength <= 16)
                    {
                        return typeof(ushort);
                    }
                    if (iLength <= 32)
                    {
                        return typeof(uint);
                    }
                    if (iLength <= 64)
                    {
                        return typeof(ulong);
                    }
                }
                // Reached for any other DataType code, or for integer lengths above 64.
                return (typeof(object));
            }
        }
    }

    
}
