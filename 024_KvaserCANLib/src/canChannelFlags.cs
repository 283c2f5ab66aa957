namespace KvaserCANLib
{
    //including constants from Kvaser CANLib file "/usr/include/canlib.h"

    public enum canChannelFlags : ulong
    {
        /// <summary>
        /// Each value is a distinct bit, so flags combine with bitwise OR.
        /// </summary>
        canCHANNEL_IS_CANFD			 = 0x00000004,
        /// <summary>
        /// Test capabilities with bitwise AND against the channel's flag word.
        /// </summary>
        canCHANNEL_CAP_CAN_FD        = 0x00080000,
        canCHANNEL_CAP_CAN_FD_NONISO = 0x00100000,
    }
}
