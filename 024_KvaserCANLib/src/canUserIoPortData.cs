using System;

namespace KvaserCANLib
{
    /// <summary>
    /// Structure used to read and write the user I/O port.
    /// User I/O pins are available in the DSUB-9 connector on leaf.
    /// </summary>
    public struct canUserIoPortData
    {
        public UInt32 portNo; // The user I/O port (0,1 or higher or greater than 127). It is always 0 for the other Kvaser interfaces.
        /// <summary>
        /// For example, 0x3 sets I/O0 and I/O1. Sent through _canIoCtl_uipd.
        /// </summary>
        public UInt32 portValue;  // Bit 0 = I/O0, bit 1 = I/O1 etc.
    }
}
