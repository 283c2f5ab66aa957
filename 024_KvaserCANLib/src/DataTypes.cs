using System.Runtime.InteropServices;
using System;

namespace KvaserCANLib
{
    /// <summary>
    /// The driver can return codes not listed here. Test for canOK, or for a negative value, rather
    /// than only matching named members.
    /// </summary>
    public enum canStatus // Note: This enum is not complete
    {
        /// <summary>
        /// Operation OK.
        /// </summary>
        canOK = 0,
        /// <summary>
        /// Parameter error
        /// </summary>
        canERR_PARAM = -1,
        /// <summary>
        /// No messages available
        /// </summary>
        canERR_NOMSG = -2,
        /// <summary>
        /// Specified hardware or equipment not found.
        /// </summary>
        canERR_NOTFOUND = -3,
        /// <summary>
        /// Out of memory
        /// </summary>
        canERR_NOMEM = -4,
        /// <summary>
        /// No channels available.
        /// </summary>
        canERR_NOCHANNELS = -5,
        /// <summary>
        /// This return code is obsolete and not used anymore.
        /// </summary>
        canERR_RESERVED_3 = -6, // Obsolete, do not use.
        /// <summary>
        /// Operation timed out.
        /// </summary>
        canERR_TIMEOUT = -7,
        /// <summary>
        /// Library not initialized.
        /// </summary>
        canERR_NOTINITIALIZED = -8,
        /// <summary>
        /// No more handles.
        /// </summary>
        canERR_NOHANDLES = -9,
        /// <summary>
        /// Handle is invalid.
        /// </summary>
        canERR_INVHANDLE = -10,
        /// <summary>
        /// Error in the ini-file (16-bit dll only).
        /// </summary>
        canERR_INIFILE = -11,
        /// <summary>
        /// CAN driver type failed. Please see T<link canStatus,canERR_DRIVER, Driver error>.
        /// </summary>
        canERR_DRIVER = -12,
        /// <summary>
        /// Transmit buffer overflow. Please see T<link canStatus,canERR_TXBUFOFL, Transmit buffer overflow>.
        /// </summary>
        canERR_TXBUFOFL = -13,
        /// <summary>
        /// This return code is obsolete and not used anymore.
        /// </summary>
        canERR_RESERVED_1 = -14, // Obsolete, do not use.
        /// <summary>
        /// Hardware error (typically an installation error or faulty cable).
        /// </summary>
        canERR_HARDWARE = -15,
        /// <summary>
        /// When using dynamic loading of the dll, this is the return code for failure to properly load the dll
        /// (win32-library only).
        /// </summary>
        canERR_DYNALOAD = -16,
        /// <summary>
        /// Can't find library. 16-bit CANLIB32.DLL or KVANY_DLL.DLL not found (win32 library only).
        /// </summary>
        canERR_DYNALIB = -17,
        /// <summary>
        /// Error during initialization in canlib32.dll.
        /// </summary>
        canERR_DYNAINIT = -18,
        /// <summary>
        /// This return code is obsolete and not used anymore.
        /// </summary>
        canERR_RESERVED_4 = -19,
        /// <summary>
        /// This return code is obsolete and not used anymore.
        /// </summary>
        canERR_RESERVED_5 = -20,
        /// <summary>
        /// This return code is obsolete and not used anymore.
        /// </summary>
        canERR_RESERVED_6 = -21,
        /// <summary>
        /// This return code is obsolete and not used anymore.
        /// </summary>
        canERR_RESERVED_2 = -22,
        /// <summary>
        /// Can't find .vxd file (win32-library only).
        /// </summary>
        canERR_DRIVERLOAD = -23,
        /// <summary>
        /// DeviceIOControl failed; use Get/SetLastError for more info (win32-library only).
        /// </summary>
        canERR_DRIVERFAILED = -24,
        
        /// <summary>
        /// It was not possible to create an setup info structure for the CAN controllers in the Windows Device Manager.
        /// This could indicate that the user has disabled the CAN controllers in the Device Manager.
        /// </summary>
        canERR_NOCONFIGMGR = -25,
        /// <summary>
        /// No card was found with the given parameters.
        /// </summary>
        canERR_NOCARD = -26,
        /// <summary>
        /// This return code is obsolete and not used anymore.
        /// </summary>
        canERR_RESERVED_7 = -27,
        /// <summary>
        /// It was not possible to access the Registry.
        /// </summary>
        canERR_REGISTRY = -28,
        /// <summary>
        /// Error in License file or license file missing.
        /// </summary>
        canERR_LICENSE = -29,
        /// <summary>
        /// Internal error in the driver. Please see T<link canStatus,canERR_INTERNAL, Internal error>.
        /// </summary>
        canERR_INTERNAL = -30,

        /// <summary>
        /// Access denied. Attempt to write to a read only parameter.
        /// canERR_NO_ACCESS can only occur for canSetBusParams(), canSetBusParamsC200(), canSetBusOutputControl() and canSetDriverMode(), and only if the bus is on.
        /// The restriction implicit in this error code is not present in CANLIB v3.3 or newer.
        /// </summary>
        canERR_NO_ACCESS = -31, // Access denied

        /// <summary>
        /// This code is RESERVED and should not be used.
        /// </summary>
        canERR__RESERVED = -32
    }

	// canReadStatus. CAN status flags bit mask. Kvaser Leaf and USBcan.
	// The status flags are obtained by canReadStatus().
	public enum canChannelStatFlags : uint 
	{ 
		/// <summary>
		/// Single-bit masks from canReadStatus. Several can be set at once, so test each with a
		/// bitwise AND.
		/// </summary>
		canSTAT_ERROR_PASSIVE   = 0x00000001,
		canSTAT_BUS_OFF         = 0x00000002,
		canSTAT_ERROR_WARNING   = 0x00000004,
		canSTAT_ERROR_ACTIVE    = 0x00000008,
		/// <summary>
		/// Error active is the normal operating state; passive, warning and bus off signal rising
		/// error counts.
		/// </summary>
		canSTAT_TX_PENDING      = 0x00000010,
		canSTAT_RX_PENDING      = 0x00000020,
		canSTAT_TXERR           = 0x00000080,
		canSTAT_RXERR           = 0x00000100,
		canSTAT_HW_OVERRUN      = 0x00000200,
		canSTAT_SW_OVERRUN      = 0x00000400,
		/// <summary>
		/// The bits are distinct, so the sum equals the OR: 0x200 + 0x400 = 0x600. (flags &amp;
		/// canSTAT_OVERRUN) != 0 catches either overrun.
		/// </summary>
		canSTAT_OVERRUN         = (canSTAT_HW_OVERRUN + canSTAT_SW_OVERRUN)
	}
	
    // canGetChannelData, First argument
	public enum canChannelData 
	{
        // NOTE: Not all of them are supported, check CanLib doc to get more info
        canCHANNELDATA_CHANNEL_CAP = 1,
        /// <summary>
        /// Passed as the item argument of canGetChannelData. Pick the overload whose data type fits
        /// the item.
        /// </summary>
        canCHANNELDATA_TRANS_CAP = 2,
        canCHANNELDATA_CHANNEL_FLAGS = 3,
        canCHANNELDATA_CARD_TYPE = 4,
        canCHANNELDATA_CARD_NUMBER = 5,
        canCHANNELDATA_CHAN_NO_ON_CARD = 6,
        canCHANNELDATA_CARD_SERIAL_NO = 7,
        canCHANNELDATA_TRANS_SERIAL_NO = 8,
        /// <summary>
        /// Firmware version of the device. Please see T<link canCHANNELDATA_CARD_FIRMWARE_REV, section 7.39>.
        /// Data type: <c>long</c>. Data size: 4 bytes.
        /// </summary>
        canCHANNELDATA_CARD_FIRMWARE_REV = 9,
        /// <summary>
        /// The device's hardware revision. Please see T<link canCHANNELDATA_CARD_HARDWARE_REV, section 7.40>.
        /// </summary>
        canCHANNELDATA_CARD_HARDWARE_REV = 10,
        /// <summary>
        /// An 8-byte value: read it with _canGetChannelData_uquad and compare it with EANnumber.
        /// </summary>
        canCHANNELDATA_CARD_UPC_NO = 11,
        canCHANNELDATA_TRANS_UPC_NO = 12,
        /// <summary>
        /// Text item: read it with _canGetChannelData_ansistring.
        /// </summary>
        canCHANNELDATA_CHANNEL_NAME = 13,
        canCHANNELDATA_DLL_FILE_VERSION = 14,
        canCHANNELDATA_DLL_PRODUCT_VERSION = 15,
        canCHANNELDATA_DLL_FILETYPE = 16,
        canCHANNELDATA_TRANS_TYPE = 17,
        canCHANNELDATA_DEVICE_PHYSICAL_POSITION = 18,
        canCHANNELDATA_UI_NUMBER = 19,
        canCHANNELDATA_TIMESYNC_ENABLED = 20,
        canCHANNELDATA_DRIVER_FILE_VERSION = 21,
        canCHANNELDATA_DRIVER_PRODUCT_VERSION = 22,
        /// <summary>
        /// A Unicode item does not fit the ANSI string overload, so use the _ASCII counterpart with
        /// it.
        /// </summary>
        canCHANNELDATA_MFGNAME_UNICODE = 23,
        canCHANNELDATA_MFGNAME_ASCII = 24,
        canCHANNELDATA_DEVDESCR_UNICODE = 25,
        canCHANNELDATA_DEVDESCR_ASCII = 26
	}

    /// <summary>
    /// Backed by ulong so it compares directly with the UInt64 read for canCHANNELDATA_CARD_UPC_NO.
    /// </summary>
    public enum EANnumber : ulong
    {
        /// <summary>
        /// Zero matches no listed product, so treat it as unknown hardware.
        /// </summary>
        KVASER_NO_EAN_UPC_NUMBER = 0,
        KVASER_LEAF_LIGHT_V2 = 2026405030291536, // 73 30130 98101 4 "Kvaser Leaf Light v2"
        KVASER_LEAF_LIGHT_HS = 2026405030274072, // 73 30130 00560 9 "Kvaser Leaf Light HS (low speed + high speed)"
        KVASER_LEAF_LIGHT_HS_GI = 2026405030281493, // 73 30130 70155 0 "Kvaser Leaf Light HS (low speed + high speed) with galvanic isolation"
        KVASER_LEAF_LIGHT_HS_OBDII = 2026405030281251, // 73 30130 69159 5 "Kvaser Leaf Light HS v2 OBDII"
        KVASER_LEAF_LIGHT_J193913 = 2026405030290467, // 73 30130 96112 9 "Kvaser Leaf Light v2 J1939-13"
        KVASER_LEAF_LIGHT_RUGGED_HS = 2026405030281846, // 73 30130 80152 2 "Kvaser Leaf Light HS Rugged"  
        KVASER_LEAF_PROFESSIONAL_HS = 2026405030274098, //73 30130 00561 6 "Kvaser Leaf Professional HS"
        KVASER_USBCAN_R = 2026405030287250, //73 30130 91355 8 "Kvaser USBcan Rugged"
    }
}
