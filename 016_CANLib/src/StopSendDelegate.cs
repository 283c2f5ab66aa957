/*
 * Parameterless callback, passed to StartSendingTransportProtocol to signal that sending finished.
 */
namespace CANLib
{
    public delegate void StopSendDelegate();
}
