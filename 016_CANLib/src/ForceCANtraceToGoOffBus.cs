namespace CANLib
{
    /// <summary>
    /// Called to force the CAN trace object to go Off Bus
    /// </summary>
    public delegate void ForceCANtraceToGoOffBus();
}
