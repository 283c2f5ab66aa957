/*
 * Protocol codes starting at 0x01, plus a callback taking a SendCanMessage.
 */
namespace CANLib
{
    public enum canProtocol {  Undefined=0x01, CANopen=0x02, J1939=0x03 }

    public delegate void StoppedSendingHandle(SendCanMessage node);
}
