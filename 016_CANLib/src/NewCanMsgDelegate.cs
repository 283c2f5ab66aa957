/*
 * Callback signature that hands one CanMessageData to a subscriber.
 */
namespace CANLib
{
    public delegate void NewCanMsgDelegate(CanMessageData inData);
}
