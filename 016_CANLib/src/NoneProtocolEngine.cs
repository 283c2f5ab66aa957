/*
 * Does nothing as a protocol engine: it ignores incoming frames, never raises its two events, and
 * leaves its activate, deactivate and transport-send calls empty. It reports the name "No
 * protocol".
 */
namespace CANLib
{
    public class NoneProtocolEngine : IProtocolEngine
    {
        string _protocolName = "No protocol";
        string _moduleVersion = "1.0.0";

        public void ProcessNewCanFrame(CanMessageData canMessage)
        {
        }

        public event NewCanMsgDelegate NewInternalCanMessageEvent;

        public event NewCanMsgDelegate NewExternalCanMessageEvent;

        public string ProtocolName
        {
            get
            { return _protocolName; }
        }

        public string ModuleVersion
        {
            get
            { return _moduleVersion; }
        }

        public void Activate(string name)
        {
            // Do Nothing
        }

        public void DeActivate()
        {
            // Do Nothing
        }

        /// <summary>
        /// Frames handed here are dropped and func is never called, so frames longer than 8 bytes
        /// sent through SendCanMessage reach no bus.
        /// </summary>
        public void StartSendingTransportProtocol(CanMessageData canMsgData, StopSendDelegate func)
        {
            // Do Nothing
        }
    }
}
