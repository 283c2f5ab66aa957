namespace CANLib
{
    /// <summary>
    /// Interface engines that will try and use to assemble/disassemble CAN frames
    /// </summary>
    public interface IProtocolEngine
    {
        /// <summary>
        /// Internal messages come from the engine itself; external ones come from the bus.
        /// </summary>
        event NewCanMsgDelegate NewInternalCanMessageEvent;
        event NewCanMsgDelegate NewExternalCanMessageEvent;
        string ProtocolName { get; }
        string ModuleVersion { get; }

        /// <summary>
        /// Send CanMessageData to protocol
        /// </summary>
        /// <param name="canMessage"></param>
        void ProcessNewCanFrame(CanMessageData canMessage);
        
        /// <summary>
        /// This NOT the same as the user radio button "Activate"
        /// Used to actually strat the listening engine in CAN trace
        /// </summary>
        /// <param name="name"></param>
        void Activate( string name );
        /// <summary>
        /// Undoes Activate and stops the listening engine.
        /// </summary>
        void DeActivate();

        /// <summary>
        /// It is required to have this. When using Transport Protocol it is required to send 1stFrame, then 2ndFrame etc.., SendCanMessage which is a class that
        /// sends CAN messages cyclically every x milli-seconds. So this must be triggered.
        /// </summary>
        /// <param name="canMsgData">CAN message to be sent</param>
        /// <param name="func">Callback function to be triggered when done. Triggered by SendCanMessage class</param>
        void StartSendingTransportProtocol(CanMessageData canMsgData, StopSendDelegate func);
    }
}
