/*
 * Contract turning one CanMessageData into a text interpretation.
 */
namespace CANLib
{
    public interface IProtocolInterpretation
    {
        string GetInterpretation(CanMessageData canData);
    }
}
