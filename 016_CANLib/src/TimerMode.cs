/*
 * Timer run modes: fire once (0) or repeat periodically (1).
 */
namespace CANLib
{
    public enum TimerMode
    {
      OneShot = 0,
      Periodic = 1
    }
}
