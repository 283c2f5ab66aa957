/*
 * Converts a CAN signal's bits in a payload into display text, parses entered text back into those
 * bits, and adds two tree nodes for listing messages and signals. A DataPresenter holds one
 * signal's start bit, length, byte order, data type, factor and offset. These are set by
 * SetSignalCharasterics, or by the GetDataPresentated overload taking a CSignalObject, which also
 * copies the value descriptions and then calls the virtual two-argument overload. Each derived
 * presenter calls GetFieldValue to pull the raw bits into a CANData and formats them as a scaled
 * physical value, decimal, hex or a value-description lookup. GetCanData goes the other way,
 * shifting a raw value into place without touching other bits, and the physical presenter first
 * undoes factor and offset.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using CANLib;
using DBCReader;

namespace NSDataPresenter
{
    /// <summary>
    /// Overlays every view at offset 0: the eight bytes, both 64-bit integers and the double share
    /// the same storage, and the float shares the first four bytes. GetFieldValue writes uDataLong,
    /// and the presenters read whichever view matches the data type.
    /// </summary>
    [StructLayout(LayoutKind.Explicit)]
    public struct CANData
    {
        [FieldOffset(0)] public byte d0;
        [FieldOffset(1)] public byte d1;
        [FieldOffset(2)] public byte d2;
        [FieldOffset(3)] public byte d3;
        [FieldOffset(4)] public byte d4;
        [FieldOffset(5)] public byte d5;
        [FieldOffset(6)] public byte d6;
        [FieldOffset(7)] public byte d7;
        [FieldOffset(0)] public UInt64 uDataLong;
        [FieldOffset(0)] public Int64 sDataLong;
        [FieldOffset(0)] public double DataDouble;
        [FieldOffset(0)] public float DataFloat;
    }

    public abstract class DataPresenter
    {
        int m_StartBit;
        int m_Length;
        /// <summary>
        /// 1 selects Intel bit numbering, and every other value takes the Motorola branches in
        /// GetFieldValue and GetCanData. invert flips bits only for 0.
        /// </summary>
        int m_ByteOrder;
        double m_Factor;
        double m_Offset;
        /// <summary>
        /// Maps raw field values to description text for DataPresenterSymbolic. It stays null until
        /// the SignalValueDesc property or the CSignalObject overload of GetDataPresentated sets
        /// it, because SetSignalCharasterics does not copy it.
        /// </summary>
        protected SortedList<long, string> _signalValueDesc = null;
        DataTypes m_DataType;

        public DataPresenter()
        {
        }

        public DataPresenter(CSignalObject signal)
        {
            SetSignalCharasterics(signal);
        }

        /// <summary>
        /// Returns the signal's raw bits right-aligned in uDataLong and masked to Length bits. The
        /// ByteOrder argument picks the branch while invert reads the ByteOrder property, so
        /// callers pass the property to keep both in step.
        /// </summary>
        protected CANData GetFieldValue(byte[] byteArray, int ByteOrder)
        {
            UInt64 u_mask = 0;
            CANData d;
            d = new CANData();
            UInt64 din = 0;
            // Builds Length one-bits; Length 64 reaches bit 63 and gives an all-ones mask without
            // ever shifting by 64.
            for (int i = 0; i < Length; i++)
                u_mask |= ((UInt64)1 << i);
            if (ByteOrder == 1) //Intel
            {
                // Moves bit 0 of byte i to position 8*i - Startbit, so the start bit becomes bit
                // 0. Example Startbit 12, Length 8: byte 1 shifts right 4 and puts its top nibble
                // in bits 0..3, byte 2 shifts left 4 into bits 4..11, byte 0 shifts right 12 to
                // zero, and the 0xFF mask keeps bits 0..7.
                for (int i = 0; i < byteArray.Length; i++)
                {
                    UInt64 temp = byteArray[i];
                    int diff = 8 * i - Startbit;
                    if (diff > 0)
                        temp <<= diff;
                    else if (diff < 0)
                        temp >>= Math.Abs(diff);
                    // Only distances under 63 are merged. C# takes a ulong shift count modulo 64,
                    // so a larger distance would not push the byte out and would mix stray bits
                    // into din.
                    if (diff < 63 && diff > -63)
                        din |= temp;
                }
            }
            else // Motorola
            {
                for (int i = 0; i < byteArray.Length; i++)
                {
                    UInt64 temp = byteArray[i];
                    temp <<= 56;
                    int diff = invert(Startbit) - 8 * i;
                    if (diff > 0)
                        temp <<= diff;
                    else if (diff < 0)
                        temp >>= Math.Abs(diff);
                    if (diff < 63 && diff > -63)
                        din |= temp;
                }
                din >>= 64 - Length;
            }
            d.uDataLong = u_mask & din;
            return d;
        }

        /// <summary>
        /// For byte order 0, mirrors the bit number inside its byte and keeps the byte: 7 becomes
        /// 0, 0 becomes 7, and 12 becomes 11. For any other byte order it returns p unchanged.
        /// </summary>
        private int invert(int p)
        {
            if (ByteOrder == 0)
            {
                int temp = p / 8;
                int ret = temp * 8;
                int b = p - ret;
                return ((temp + 1) * 8 - (b + 1));
            }
            else
                return p;
        }

        /// <summary>
        /// Copies layout and scaling from the signal but leaves SignalValueDesc as it was.
        /// </summary>
        public void SetSignalCharasterics(CSignalObject signal)
        {
            ByteOrder = signal.iFormat;
            DataType = (DataTypes)signal.DataType;
            Factor = signal.dFactor;
            Length = signal.iLength;
            Offset = signal.dOffset;
            Startbit = signal.iStartBit;
        }

        /// <summary>
        /// Picks the smallest .NET type that holds Length bits for integer signals, and float or
        /// double by data type. Lengths over 64 and other data types give object.
        /// DataPresenterPhysical.GetCanData converts the raw value to this type before handing it
        /// to the base.
        /// </summary>
        public Type ValueType
        {
            get
            {
                if (DataType == DataTypes.DataType_Double)
                    return typeof(Double);
                if (DataType == DataTypes.DataType_Float)
                    return typeof(float);
                if (DataType == DataTypes.DataType_Signed)
                {
                    if (Length <= 8)
                        return typeof(sbyte);
                    if (Length <= 16)
                        return typeof(Int16);
                    if (Length <= 32)
                        return typeof(Int32);
                    if (Length <= 64)
                        return typeof(Int64);
                }
                else if (DataType == DataTypes.DataType_Unsigned)
                {
                    if (Length <= 8)
                        return typeof(byte);
                    if (Length <= 16)
                        return typeof(UInt16);
                    if (Length <= 32)
                        return typeof(UInt32);
                    if (Length <= 64)
                        return typeof(UInt64);
                }
                return typeof(object);
            }
        }

        /// <summary>
        /// Fallback text for a presenter that does not override this; the derived classes supply
        /// the real formatting.
        /// </summary>
        public virtual string GetDataPresentated(byte[] byteArray, IFormatProvider iFormatProvider)
        {
            return ("Abstract class, can not make presentation");
        }

        /// <summary>
        /// Writes an entered raw value (an integer, or a number for float and double signals) into
        /// the signal's bits in destinationDataParam and keeps all other bits. Returns false when
        /// the payload is too short, and in that case writes nothing. Convert throws FormatException
        /// or OverflowException on text that does not parse into the target type.
        /// </summary>
        public virtual bool GetCanData(ref byte[] destinationDataParam, string sourceData, IFormatProvider iFormatProvider)
        {
            UInt64 value = 0;
            UInt64 mask = 0;
            int firstByte = 0;
            int indexByte = 0;
            int lengthBytes = 0;
            // A 64-bit field takes the whole mask; shifting a ulong by 64 would shift by 0.
            mask = Length >= 64 ? UInt64.MaxValue : (1UL << Length) - 1;
            // Signed text is parsed as Int64 and reinterpreted as ulong, so a negative value is
            // sign-extended two's complement and the mask at the write keeps only the field's
            // Length bits. A data type matching none of these branches leaves value at 0.
            if (this.DataType == DataTypes.DataType_Signed)
            {
                value = (ulong)Convert.ToInt64(sourceData);
            }
            if (this.DataType == DataTypes.DataType_Unsigned)
            {
                value = Convert.ToUInt64(sourceData);
            }
            // Float and double values are sent as their IEEE 754 bits, the way they are decoded.
            if (this.DataType == DataTypes.DataType_Float && Length <= 32)
            {
                value = BitConverter.ToUInt32(BitConverter.GetBytes(Convert.ToSingle(sourceData)), 0);
            }
            else if (this.DataType == DataTypes.DataType_Float || this.DataType == DataTypes.DataType_Double)
            {
                value = (ulong)BitConverter.DoubleToInt64Bits(Convert.ToDouble(sourceData));
            }

            // firstByte is the bit position inside a byte where the value's least significant bit
            // lands, and indexByte is the first byte written.
            if (ByteOrder == 1) //Intel
            {
                firstByte = this.Startbit % 8;
                indexByte = this.Startbit / 8;
            }
            else // Motorola
            {
                // For Motorola, Startbit names the most significant bit, so this finds where the
                // least significant bit falls inside its byte. Example Startbit 7, Length 4: (7 +
                // 9 - 4) % 8 = 4, so the value occupies bits 4..7 of byte 0. With Length 16 the
                // same start bit gives 0.
                firstByte = (this.Startbit + 8 + 1 - (this.Length % 8)) % 8;
                indexByte = this.Startbit / 8;
            }

            // Counts the bytes the shifted field touches, rounding up. Example Intel Startbit 12,
            // Length 8: firstByte is 4, (4 + 8) / 8 = 1 with a remainder, so 2 bytes.
            lengthBytes = (firstByte + this.Length) / 8;
            if (((firstByte + this.Length) % 8) != 0)
                lengthBytes++;
            mask <<= firstByte;
            value <<= firstByte;
            // Reverses the bytes and drops the unused low ones so the value's most significant
            // byte goes to indexByte first. Example Startbit 7, Length 16, value 0x1234: after the
            // swap and the shift by 48, value is 0x3412, and the loop writes 0x12 to byte 0 and
            // 0x34 to byte 1, which GetFieldValue reads back as 0x1234.
            if (ByteOrder == 0) // Motorola swap byte order
            {
                value = this.ByteSwap(value);
                mask = this.ByteSwap(mask);
                value >>= (64 - (lengthBytes * 8));
                mask >>= (64 - (lengthBytes * 8));
            }
            if ((destinationDataParam.Length - indexByte) < (lengthBytes))
                return false;
            int j = 0;
            // Each byte first clears the masked bits and then ORs in the value's masked bits, so
            // bits of other signals sharing these bytes survive.
            for (int i = indexByte; i < indexByte + lengthBytes; i++)
            {
                destinationDataParam[i] &= (byte)~(mask >> (j * 8));
                destinationDataParam[i] |= (byte)((value & mask) >> (j * 8));
                j++;
            }
            return true;
        }

        /// <summary>
        /// Loads every signal setting, value descriptions included, into this presenter and keeps
        /// them for later calls. It then runs the derived two-argument overload through virtual
        /// dispatch.
        /// </summary>
        public virtual string GetDataPresentated(CSignalObject sigObj, byte[] byteArray, IFormatProvider iFormatProvider)
        {
            this.ByteOrder = sigObj.iFormat;
            this.DataType = (DataTypes)sigObj.DataType;
            this.Factor = sigObj.dFactor;
            this.Length = sigObj.iLength;
            this.Offset = sigObj.dOffset;
            this.Startbit = sigObj.iStartBit;
            this._signalValueDesc = sigObj.SignalValueDesc;
            return (GetDataPresentated(byteArray, iFormatProvider));
        }

        /// <summary>
        /// Bit number in the payload counting from bit 0 of byte 0; for Motorola it names the
        /// signal's most significant bit.
        /// </summary>
        public virtual int Startbit
        {
            get { return m_StartBit; }
            set { m_StartBit = value; }
        }

        /// <summary>
        /// Signal width in bits; the presenters throw DataPresenterException for widths above 64.
        /// </summary>
        public virtual int Length
        {
            get { return m_Length; }
            set { m_Length = value; }
        }

        public virtual int ByteOrder
        {
            get { return m_ByteOrder; }
            set { m_ByteOrder = value; }
        }

        public virtual double Factor
        {
            get { return m_Factor; }
            set { m_Factor = value; }
        }

        public virtual double Offset
        {
            get { return m_Offset; }
            set { m_Offset = value; }
        }

        public SortedList<long, string> SignalValueDesc
        {
            get { return this._signalValueDesc; }
            set { this._signalValueDesc = value; }
        }

        public virtual DataTypes DataType
        {
            get { return m_DataType; }
            set { m_DataType = value; }
        }

        /// <summary>
        /// Reverses all eight bytes, so the lowest byte moves to the top and the highest to the
        /// bottom. GetCanData uses it on Motorola values and masks.
        /// </summary>
        protected ulong ByteSwap(ulong number)
        {
            return ((number & 0x00000000000000FF) >> 0) << 56 |
                   ((number & 0x000000000000FF00) >> 8) << 48 |
                   ((number & 0x0000000000FF0000) >> 16) << 40 |
                   ((number & 0x00000000FF000000) >> 24) << 32 |
                   ((number & 0x000000FF00000000) >> 32) << 24 |
                   ((number & 0x0000FF0000000000) >> 40) << 16 |
                   ((number & 0x00FF000000000000) >> 48) << 8 |
                   ((number & 0xFF00000000000000) >> 56) << 0;
        }

        /// <summary>
        /// Four-byte version of the same reversal.
        /// </summary>
        protected uint ByteSwap(uint number)
        {
            return ((number & 0x000000FF) << 24) + ((number & 0x0000FF00) << 8) +
        ((number & 0x00FF0000) >> 8) + ((number & 0xFF000000) >> 24);
        }

        /// <summary>
        /// Two-byte version of the same reversal.
        /// </summary>
        protected UInt16 ByteSwap(UInt16 number)
        {
            return (UInt16)(((UInt16)(number >> 8)) | (number << 8));
        }
    }

    /// <summary>
    /// Shows the scaled value raw * Factor + Offset, and writes entered physical values by
    /// inverting that scaling.
    /// </summary>
    public class DataPresenterPhysical : DataPresenter
    {

        public DataPresenterPhysical() : base()
        {
        }

        public DataPresenterPhysical(CSignalObject signal)
            : base(signal)
        {
        }

        /// <summary>
        /// Turns a physical value into a raw one before the base writes it, computing (x - Offset)
        /// / Factor, converted to ValueType and back to text. Example Factor 0.5, Offset -40, input
        /// "20": (20 + 40) / 0.5 = 120, which an 8-bit unsigned signal writes as 120. Converting to
        /// an integer type rounds to nearest with ties to even and throws OverflowException out of
        /// range. Parsing and ToString use the current culture.
        /// </summary>
        public override bool GetCanData(ref byte[] destinationDataParam, string targetData, IFormatProvider iFormatProvider)
        {
            targetData = Convert.ChangeType(((Convert.ToDouble(targetData) - this.Offset) / this.Factor), this.ValueType).ToString();
            return base.GetCanData(ref destinationDataParam, targetData, iFormatProvider);
        }

        public override string GetDataPresentated(byte[] byteArray, IFormatProvider iFormatProvider)
        {
            // tempValue holds the field bits zero-extended; each branch narrows them to its width
            // type before scaling.
            CANData d = GetFieldValue(byteArray, ByteOrder);
            Int64 tempValue = (Int64)d.uDataLong;
            if (DataType == DataTypes.DataType_Unsigned)
            {
                if (Length <= 8)
                    return Convert.ToString((byte)tempValue * Factor + Offset, iFormatProvider);
                if (Length <= 16)
                    return Convert.ToString((UInt16)tempValue * Factor + Offset, iFormatProvider);
                if (Length <= 32)
                    return Convert.ToString((UInt32)tempValue * Factor + Offset, iFormatProvider);
                if (Length <= 64)
                    return Convert.ToString((UInt64)tempValue * Factor + Offset, iFormatProvider);
                throw new DataPresenterException("CAN message length spec invalid!");
            }
            else if (DataType == DataTypes.DataType_Signed)
            {
                // Sign-extends the Length-bit field by shifting its top bit into the type's sign
                // bit and shifting arithmetically back. Example Length 4, raw 0xE: (sbyte)0xE0 is
                // -32, and shifting right 4 gives -2, which becomes -2 * Factor + Offset.
                if (Length <= 8)
                    return Convert.ToString((sbyte)((sbyte)(tempValue << (8 - Length)) >> (8 - Length)) * Factor + Offset, iFormatProvider);
                if (Length <= 16)
                    return Convert.ToString((Int16)((Int16)(tempValue << (16 - Length)) >> (16 - Length)) * Factor + Offset, iFormatProvider);
                if (Length <= 32)
                    return Convert.ToString((Int32)((Int32)(tempValue << (32 - Length)) >> (32 - Length)) * Factor + Offset, iFormatProvider);
                if (Length <= 64)
                    return Convert.ToString((Int64)((Int64)(tempValue << (64 - Length)) >> (64 - Length)) * Factor + Offset, iFormatProvider);
                throw new DataPresenterException("CAN message length spec invalid!");
            }

            else if (DataType == DataTypes.DataType_Float)
            {
                // Reads the IEEE 754 bits straight from the overlay: fields up to 32 bits as
                // float, wider ones as double.
                if (Length <= 32)
                    return Convert.ToString((float)d.DataFloat * Factor + Offset, iFormatProvider);
                if (Length <= 64)
                    return Convert.ToString((double)d.DataDouble * Factor + Offset, iFormatProvider);
                throw new DataPresenterException("CAN message length spec invalid!");
            }
            else if (DataType == DataTypes.DataType_Double)
            {
                if (Length <= 64)
                    return Convert.ToString((double)d.DataDouble * Factor + Offset, iFormatProvider);
                throw new DataPresenterException("CAN message length spec invalid!");
            }

            // Reached for data types other than the four handled above.
            throw new DataPresenterException("CAN message length spec invalid!");
        }
    }

    /// <summary>
    /// Prints the unscaled field value in base 10, using neither Factor nor Offset.
    /// </summary>
    public sealed class DataPresenterRawDecimal : DataPresenter
    {
        public DataPresenterRawDecimal() : base()
        {
        }

        public DataPresenterRawDecimal(CSignalObject signal)
            : base(signal)
        {
        }

        public override string GetDataPresentated(byte[] byteArray, IFormatProvider iFormatProvider)
        {
            CANData d = GetFieldValue(byteArray, ByteOrder);
            Int64 tempValue = (Int64)d.uDataLong;
            if (DataType == DataTypes.DataType_Unsigned)
            {
                if (Length <= 8)
                    return Convert.ToString((byte)tempValue, 10);
                if (Length <= 16)
                    return Convert.ToString((UInt16)tempValue, 10);
                if (Length <= 32)
                    return Convert.ToString((UInt32)tempValue, 10);
                if (Length <= 64)
                    return Convert.ToString((UInt64)tempValue);
                throw new DataPresenterException("CAN message length spec invalid!");
            }
            else if (DataType == DataTypes.DataType_Signed)
            {
                if (Length <= 8)
                    return Convert.ToString((sbyte)tempValue, 10);
                if (Length <= 16)
                    return Convert.ToString((Int16)tempValue, 10);
                if (Length <= 32)
                    return Convert.ToString((Int32)tempValue, 10);
                if (Length <= 64)
                    return Convert.ToString((Int64)tempValue, 10);
                throw new DataPresenterException("CAN message length spec invalid!");
            }

            else if (DataType == DataTypes.DataType_Float)
            {
                // Floating-point fields are printed with the current culture, because
                // iFormatProvider is not passed here.
                if (Length <= 32)
                    return Convert.ToString((float)d.DataFloat);
                if (Length <= 64)
                    return Convert.ToString((double)d.DataDouble);
                throw new DataPresenterException("CAN message length spec invalid!");
            }
            else if (DataType == DataTypes.DataType_Double)
            {
                if (Length <= 64)
                    return Convert.ToString((double)d.DataDouble);
                throw new DataPresenterException("CAN message length spec invalid!");
            }

            throw new DataPresenterException("CAN message length spec invalid!");
        }
    }

    /// <summary>
    /// Prints the unscaled field value in hexadecimal; Factor, Offset and the format provider are
    /// not used.
    /// </summary>
    public sealed class DataPresenterRawHEX : DataPresenter
    {

        public DataPresenterRawHEX() : base()
        {

        }

        public DataPresenterRawHEX(CSignalObject signal)
            : base(signal)
        {
        }

        public override string GetDataPresentated(byte[] byteArray, IFormatProvider iFormatProvider)
        {
            CANData d = GetFieldValue(byteArray, ByteOrder);
            Int64 tempValue = (Int64)d.uDataLong;
            if (DataType == DataTypes.DataType_Unsigned)
            {
                // Convert.ToString with base 16 gives lowercase digits without leading zeros,
                // while the 64-bit case uses the "X" format and gives uppercase.
                if (Length <= 8)
                    return Convert.ToString((byte)tempValue, 16);
                if (Length <= 16)
                    return Convert.ToString((UInt16)tempValue, 16);
                if (Length <= 32)
                    return Convert.ToString((UInt32)tempValue, 16);
                if (Length <= 64)
                    return ((UInt64)tempValue).ToString("X");
                throw new DataPresenterException("CAN message length spec invalid!");
            }
            else if (DataType == DataTypes.DataType_Signed)
            {
                // Sign-extends the same way as the physical presenter. A negative result prints as
                // the two's-complement hex digits of the integer type Convert.ToString receives.
                if (Length <= 8)
                    return Convert.ToString((sbyte)((sbyte)(tempValue << (8 - Length)) >> (8 - Length)), 16);
                if (Length <= 16)
                    return Convert.ToString((Int16)((Int16)(tempValue << (16 - Length)) >> (16 - Length)), 16);
                if (Length <= 32)
                    return Convert.ToString((Int32)((Int32)(tempValue << (32 - Length)) >> (32 - Length)), 16);
                if (Length <= 64)
                    return Convert.ToString((Int64)((Int64)(tempValue << (64 - Length)) >> (64 - Length)), 16);
                throw new DataPresenterException("CAN message length spec invalid!");
            }

            else if (DataType == DataTypes.DataType_Float)
            {
                // Floating-point fields are printed as decimal numbers, not in hex.
                if (Length <= 32)
                    return Convert.ToString((float)d.DataFloat);
                if (Length <= 64)
                    return Convert.ToString((double)d.DataDouble);
                throw new DataPresenterException("CAN message length spec invalid!");
            }
            else if (DataType == DataTypes.DataType_Double)
            {
                if (Length <= 64)
                    return Convert.ToString((double)d.DataDouble);
                throw new DataPresenterException("CAN message length spec invalid!");
            }
            throw new DataPresenterException("CAN message length spec invalid!");
        }
    }

    /// <summary>
    /// Returns the description text for a field's raw value from SignalValueDesc. When the list is
    /// null, empty or lacks the value, it returns a fixed message instead. It has only the
    /// parameterless constructor, so descriptions arrive through the SignalValueDesc property or
    /// the CSignalObject overload of GetDataPresentated.
    /// </summary>
    public sealed class DataPresenterSymbolic : DataPresenter
    {
        public DataPresenterSymbolic() : base()
        {
             
        }

        public override string GetDataPresentated(byte[] byteArray, IFormatProvider iFormatProvider)
        {
            CANData d = GetFieldValue(byteArray, ByteOrder);
            Int64 tempValue = (Int64)d.uDataLong;
            if (DataType == DataTypes.DataType_Unsigned)
            {
                if (Length <= 8)
                {
                    // Unsigned keys are the zero-extended raw value; the three texts below tell a
                    // null list, an empty list and a missing key apart.
                    byte tempValue2 = (byte)tempValue;
                    if (this.SignalValueDesc != null)
                    {
                        long key = tempValue2;
                        if (this.SignalValueDesc.Count == 0)
                            return ("Signals not defined!");
                        else if (this.SignalValueDesc.ContainsKey(key))
                        {
                            string valueName;
                            this.SignalValueDesc.TryGetValue(key, out valueName);
                            return (valueName);
                        }
                        else
                            return ("Signal not defined!");
                    }
                    else
                        return ("Signal names not defined!");
                }
                if (Length <= 16)
                {
                    UInt16 tempValue2 = (UInt16)tempValue;
                    if (this.SignalValueDesc != null)
                    {
                        long key = tempValue2;
                        if (this.SignalValueDesc.Count == 0)
                            return ("Signals not defined!");
                        else if (this.SignalValueDesc.ContainsKey(key))
                        {
                            string valueName;
                            this.SignalValueDesc.TryGetValue(key, out valueName);
                            return (valueName);
                        }
                        else
                            return ("Signal not defined!");
                    }
                    else
                        return ("Signal names not defined!");
                }
                if (Length <= 32)
                {
                    UInt32 tempValue2 = (UInt32)tempValue;
                    if (this.SignalValueDesc != null)
                    {
                        long key = tempValue2;
                        if (this.SignalValueDesc.Count == 0)
                            return ("Signals not defined!");
                        else if (this.SignalValueDesc.ContainsKey(key))
                        {
                            string valueName;
                            this.SignalValueDesc.TryGetValue(key, out valueName);
                            return (valueName);
                        }
                        else
                            return ("Signal not defined!");
                    }
                    else
                        return ("Signal names not defined!");
                }
                if (Length <= 64)
                {
                    UInt64 tempValue2 = (UInt64)tempValue;
                    if (this.SignalValueDesc != null)
                    {
                        // A 64-bit value above Int64.MaxValue becomes a negative key, so its
                        // description must be stored under that reinterpreted long.
                        long key = (long)tempValue2;
                        if (this.SignalValueDesc.Count == 0)
                            return ("Signals not defined!");
                        else if (this.SignalValueDesc.ContainsKey(key))
                        {
                            string valueName;
                            this.SignalValueDesc.TryGetValue(key, out valueName);
                            return (valueName);
                        }
                        else
                            return ("Signal not defined!");
                    }
                    else
                        return ("Signal names not defined!");
                }
                throw new DataPresenterException("CAN message length spec invalid!");
            }
            else if (DataType == DataTypes.DataType_Signed)
            {
                if (Length <= 8)
                {
                    sbyte tempValue2 = (sbyte)tempValue;
                    if (this.SignalValueDesc != null)
                    {
                        // Sign-extends the Length-bit value inside a long so that negative
                        // descriptions match. Example Length 4, raw 0xE: key 14 shifted left 60
                        // and arithmetically right 60 gives -2.
                        long key = tempValue2;
                        key <<= (64 - Length);
                        key >>= (64 - Length);
                        if (this.SignalValueDesc.Count == 0)
                            return ("Signals not defined!");
                        else if (this.SignalValueDesc.ContainsKey(key))
                        {
                            string valueName;
                            this.SignalValueDesc.TryGetValue(key, out valueName);
                            return (valueName);
                        }
                        else
                            return ("Signal not defined!");
                    }
                    else
                        return ("Signal names not defined!");
                }
                if (Length <= 16)
                {
                    Int16 tempValue2 = (Int16)tempValue;
                    if (this.SignalValueDesc != null)
                    {
                        long key = tempValue2;
                        key <<= (64 - Length);
                        key >>= (64 - Length);
                        if (this.SignalValueDesc.Count == 0)
                            return ("Signals not defined!");
                        else if (this.SignalValueDesc.ContainsKey(key))
                        {
                            string valueName;
                            this.SignalValueDesc.TryGetValue(key, out valueName);
                            return (valueName);
                        }
                        else
                            return ("Signal not defined!");
                    }
                    else
                        return ("Signal names not defined!");
                }
                if (Length <= 32)
                {
                    Int32 tempValue2 = (Int32)tempValue;
                    if (this.SignalValueDesc != null)
                    {
                        long key = tempValue2;
                        key <<= (64 - Length);
                        key >>= (64 - Length);
                        if (this.SignalValueDesc.Count == 0)
                            return ("Signals not defined!");
                        else if (this.SignalValueDesc.ContainsKey(key))
                        {
                            string valueName;
                            this.SignalValueDesc.TryGetValue(key, out valueName);
                            return (valueName);
                        }
                        else
                            return ("Signal not defined!");
                    }
                    else
                        return ("Signal names not defined!");
                }
                if (Length <= 64)
                {
                    Int64 tempValue2 = (Int64)tempValue;
                    if (this.SignalValueDesc != null)
                    {
                        tempValue2 <<= (64 - Length);
                        tempValue2 >>= (64 - Length);
                        long key = tempValue2;
                        if (this.SignalValueDesc.Count == 0)
                            return ("Signals not defined!");
                        else if (this.SignalValueDesc.ContainsKey(key))
                        {
                            string valueName;
                            this.SignalValueDesc.TryGetValue(key, out valueName);
                            return (valueName);
                        }
                        else
                            return ("Signal not defined!");
                    }
                    else
                        return ("Signal names not defined!");
                }
                throw new DataPresenterException("CAN message length spec invalid!");
            }
            // Float, double and any other data type have no lookup here and fall through to this
            // text.
            return ("Signal names not defined!");
        }
    }

    /// <summary>
    /// Tree node for one CAN message. It carries the database name, 32-bit identifier, isExtended
    /// flag and software channel given to the second constructor, and the parameterless constructor
    /// leaves them at their defaults. Only SoftwareChannel can change later, and both constructors
    /// start SignalList empty.
    /// </summary>
    public class MessageNode : TreeNode
    {
        String _databaseName;
        UInt32 _canId_32bit;
        bool _isExtended;
        int _softwareChannel;
        public System.Collections.ArrayList SignalList;

        public MessageNode()
        {
            this.Text = "Message";
            this.SignalList = new System.Collections.ArrayList();
        }

        public MessageNode(String sText, String databaseName, UInt32 canId_32bit, bool isExtended, int softwareChannel)
        {
            this.Text = sText;
            this.SignalList = new System.Collections.ArrayList();
            this._canId_32bit = canId_32bit;
            this._databaseName = databaseName;
            this._isExtended = isExtended;
            this._softwareChannel = softwareChannel;
        }

        public int SoftwareChannel
        {
            get { return _softwareChannel; }
            set { _softwareChannel = value; }
        }

        public String DatabaseName
        {
            get { return _databaseName; }
        }

        public UInt32 CanId_32bit
        {
            get { return _canId_32bit; }
        }

        public bool IsExtendedId
        {
            get { return _isExtended; }
        }
    }

    /// <summary>
    /// Tree node holding an ArrayList of signals, created empty by both constructors; the setter
    /// can replace the list, including with null.
    /// </summary>
    public class SignalNode : TreeNode
    {
        System.Collections.ArrayList _signalList;

        public SignalNode()
        {
            this.Text = "Signals";
            this._signalList = new System.Collections.ArrayList();
        }

        public SignalNode(string sText)
        {
            this.Text = sText;
            this._signalList = new System.Collections.ArrayList();
        }

        public System.Collections.ArrayList SignalList
        {
            get { return _signalList; }
            set { _signalList = value; }
        }

    }
}
