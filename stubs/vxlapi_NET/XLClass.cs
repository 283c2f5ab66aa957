// Stand-in for Vector's XL Driver Library .NET wrapper (vxlapi_NET): the structures VectorCANLib uses.
namespace vxlapi_NET
{
    public class XLClass
    {
        public struct xl_bus_params
        {
            public byte outputMode;
        }

        /// <summary>
        /// Holds fewer fields than the library's channel configuration, which also reports the
        /// hardware type, hardware index and transceiver; this stub has none of those.
        /// </summary>
        public class xl_channel_config
        {
            public string name = "";
            public byte channelIndex;
            public ulong channelMask;
            public uint channelBusCapabilities;
            public uint serialNumber;
            public xl_bus_params busParams;
        }

        public class xl_driver_config
        {
            public uint dllVersion;
            public uint channelCount;
            public xl_channel_config[] channel = new xl_channel_config[0];
        }

        public class xl_chip_params
        {
            public uint bitrate;
            public byte sjw;
            public byte tseg1;
            public byte tseg2;
            public byte sam;
        }

        public struct xl_can_msg
        {
            /// <summary>Bit 31 set marks an extended identifier.</summary>
            public uint id;
            public XLDefine.XL_MessageFlags flags;
            public ushort dlc;
            public byte[] data;
        }

        public struct xl_chipstate
        {
            public XLDefine.XL_BusStatus busStatus;
            public byte txErrorCounter;
            public byte rxErrorCounter;
        }

        public struct xl_tag_data
        {
            public xl_can_msg can_Msg;
            public xl_chipstate chipState;
        }

        public class xl_event
        {
            public XLDefine.XL_EventTags tag;
            public byte chanIndex;
            /// <summary>Nanoseconds since the port's clock was reset.</summary>
            public ulong timeStamp;
            public xl_tag_data tagData;
        }
    }
}
