/*
 * Lists three bus kinds, plain CAN, J1939 and CANOpen, numbered 0 to 2.
 */
namespace CANLib
{
    public enum BusTypes
    {
      CAN = 0, J1939 = 1, CANOpen = 2
    }
}
