/*
 * Four display modes for values: physical, raw decimal, raw hex, symbolic.
 */
namespace CANLib
{
    public enum DisplayTypes
    {
      Physical = 0, RawDecimal = 1, RawHEX = 2, Symbolic = 3
    }
}
