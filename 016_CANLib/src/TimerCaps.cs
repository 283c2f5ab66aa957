/*
 * Pair of int fields holding a timer's minimum and maximum period.
 */
namespace CANLib
{
    public struct TimerCaps
    {
      public int periodMin;
      public int periodMax;
    }
}
