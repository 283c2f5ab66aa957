/*
 * Contract mapping a 32-bit CAN id through primary and secondary DBC translations.
 */
namespace CANLib
{
    public interface ICanFrameProtocolLayer
    {
        uint CanId_32_PrimaryDBCTranslation(uint canId_32bit);
        uint CanId_32_SecondaryDBCTranslation(uint canId_32bit);
    }
}
