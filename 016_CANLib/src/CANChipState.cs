/*
 * Callback signature that hands a ChipInfo to chip state change subscribers.
 */
namespace CANLib
{
    public delegate void CANChipStateChangeDelegate(ChipInfo stateInfo);
}
