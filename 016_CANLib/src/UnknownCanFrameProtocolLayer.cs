/*
 * Identity translation: both methods return the id unchanged, e.g. 0x18FEF100 stays 0x18FEF100.
 */
namespace CANLib
{
    public class UnknownCanFrameProtocolLayer : ICanFrameProtocolLayer
    {
        public uint CanId_32_PrimaryDBCTranslation(uint canId_32bit)
        {
            return canId_32bit;
        }

        public uint CanId_32_SecondaryDBCTranslation(uint canId_32bit)
        {
            return canId_32bit;
        }
    }
}
