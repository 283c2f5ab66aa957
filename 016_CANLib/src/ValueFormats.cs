using System;

namespace CANLib {
    // This enumeration defines supported formats for displaying the physical,
    // raw or symbolic value of a signal value specification.
    // Empty indicates the value is not specified.
    // Physical indicates the physical value is to be displayed. It is displayed as a
    // floating point value with decimal point and units.
    // RawDecimal indicates the raw value is to be displayed.
    // raw value is defined as the value sent on the bus. Decimal indicates it is
    // to be sent or shows it has been received as a decimal value.
    // RawHEX indicates the raw value is to be sent on the bus as a raw
    // HEX value or and indicates the value received is in hex.
    // Symbolic indicates the symbolic value is to be sent on the bus using a 
    // symbolic label or indicates the value received matches the symbolic
    // name as defined in the database.
    public enum ValueFormats {
        /// <summary>
        /// Empty is -1 so the defined formats start at zero; code that casts these values to an
        /// index or compares them numerically must treat -1 as "no format" rather than a valid
        /// position.
        /// </summary>
        Empty = -1,
        Physical = 0,
        /// <summary>
        /// Decimal and HEX differ only in text form; both carry the same raw bus value.
        /// </summary>
        RawDecimal = 1,
        RawHEX = 2,
        Symbolic = 3
    }
}
