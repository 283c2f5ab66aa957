// Stand-in for Softing's CAN Layer 2 .NET interface (CANL2dotNET): the types SoftingCANLib uses.
namespace CANL2dotNET
{
    public enum E_CALLBACK_TYPE_ID
    {
        CANL2_CALL_ID_NONE = 0,
        CANL2_CALL_ID_RCV_DATA = 1,
        CANL2_CALL_ID_RCV_REMOTE = 2,
        CANL2_CALL_ID_SEND_DATA = 3,
        CANL2_CALL_ID_BUSSTATE = 4,
        CANL2_CALL_ID_SEND_REMOTE = 5,
        CANL2_CALL_ID_RCV_DATA_EXT = 6,
        CANL2_CALL_ID_SEND_DATA_EXT = 7,
        CANL2_CALL_ID_SEND_REMOTE_EXT = 8,
        CANL2_CALL_ID_RCV_REMOTE_EXT = 9,
        CANL2_CALL_ID_NOK = 10,
        CANL2_CALL_ID_ERROR_FRAME = 11,
    }

    public enum E_CAN_STATE_BUS
    {
        CAN_BUS_STATE_ERROR_ACTIVE = 0,
        CAN_BUS_STATE_ERROR_PASSIVE = 1,
        CAN_BUS_STATE_BUS_OFF = 2,
    }

    /// <summary>
    /// Bit timing for an 8 MHz controller clock, and acceptance code and mask (a mask bit set
    /// means the identifier bit must equal the code bit).
    /// </summary>
    public class L2CONFIG
    {
        public int s32Prescaler;
        public int s32Tseg1;
        public int s32Tseg2;
        public int s32Sam;
        public int s32Sjw;
        public int s32AccCodeStd;
        public int s32AccMaskStd;
        public int s32AccCodeXtd;
        public int s32AccMaskXtd;
        public int s32OutputCtrl;
        public int bEnableAck;
        public int bEnableErrorframe;
    }

    /// <summary>
    /// One callback's content. Time is in microseconds since the channel was initialized.
    /// </summary>
    public class PARAM_CLASS
    {
        public ulong Time;
        public uint Ident;
        public int DataLength;
        public byte[] RCV_data = new byte[8];
        public int Bus_state;
    }

    /// <summary>
    /// One entry of the channel list.
    /// </summary>
    public class CHDSNAPSHOT
    {
        public string ChannelName;
        public uint u32Serialnumber;
        public uint u32DeviceType;
        public uint u32PhysCh;
        public uint bIsOpen;
    }
}
