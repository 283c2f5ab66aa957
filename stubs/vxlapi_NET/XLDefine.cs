// Stand-in for Vector's XL Driver Library .NET wrapper (vxlapi_NET): the constants VectorCANLib uses.
using System;

namespace vxlapi_NET
{
    public class XLDefine
    {
        /// <summary>
        /// Only some of the library's status codes are named here. Any other code the real driver
        /// returns has no named member in this stub and shows only as its number.
        /// </summary>
        public enum XL_Status : short
        {
            XL_SUCCESS = 0,
            XL_ERR_QUEUE_IS_EMPTY = 10,
            XL_ERR_QUEUE_IS_FULL = 11,
            XL_ERR_TX_NOT_POSSIBLE = 12,
            XL_ERR_WRONG_PARAMETER = 101,
            XL_ERR_INVALID_ACCESS = 112,
            XL_ERR_PORT_IS_OFFLINE = 113,
            XL_ERR_NOT_IMPLEMENTED = 117,
            XL_ERR_INVALID_PORT = 118,
            XL_ERR_CANNOT_OPEN_DRIVER = 201,
        }

        public enum XL_EventTags : byte
        {
            XL_RECEIVE_MSG = 1,
            XL_CHIP_STATE = 4,
            XL_TRANSMIT_MSG = 10,
        }

        [Flags]
        public enum XL_MessageFlags : ushort
        {
            XL_CAN_MSG_FLAG_NONE = 0x00,
            XL_CAN_MSG_FLAG_ERROR_FRAME = 0x01,
            XL_CAN_MSG_FLAG_OVERRUN = 0x02,
            XL_CAN_MSG_FLAG_NERR = 0x04,
            XL_CAN_MSG_FLAG_REMOTE_FRAME = 0x10,
            XL_CAN_MSG_FLAG_TX_COMPLETED = 0x40,
            XL_CAN_MSG_FLAG_TX_REQUEST = 0x80,
        }

        public enum XL_BusStatus : byte
        {
            XL_CHIPSTAT_BUSOFF = 0x01,
            XL_CHIPSTAT_ERROR_PASSIVE = 0x02,
            XL_CHIPSTAT_ERROR_WARNING = 0x04,
            XL_CHIPSTAT_ERROR_ACTIVE = 0x08,
        }

        public enum XL_OutputMode : byte
        {
            XL_OUTPUT_MODE_SILENT = 0,
            XL_OUTPUT_MODE_NORMAL = 1,
        }

        public enum XL_BusTypes : uint
        {
            XL_BUS_TYPE_NONE = 0,
            XL_BUS_TYPE_CAN = 1,
        }

        [Flags]
        public enum XL_BusCapabilities : uint
        {
            XL_BUS_COMPATIBLE_CAN = 0x1,
            XL_BUS_ACTIVE_CAP_CAN = 0x10000,
        }

        public enum XL_InterfaceVersion : uint
        {
            XL_INTERFACE_VERSION = 3,
        }

        public enum XL_AC_Flags : uint
        {
            XL_ACTIVATE_NONE = 0,
            XL_ACTIVATE_RESET_CLOCK = 8,
        }
    }
}
