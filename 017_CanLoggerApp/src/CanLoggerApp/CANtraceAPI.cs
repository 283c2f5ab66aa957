using System.Collections.Generic;
using CANLib;

namespace CanLoggerApp
{
    /// <summary>
    /// Script-side entry point; channel is an index into the device list given at construction.
    /// </summary>
    public class CANtraceAPI
    {
        List<IDevice> _deviceList;

        [System.CLSCompliant(false)]
        public CANtraceAPI(List<IDevice> deviceList)
        {
            _deviceList = deviceList;
        }

        public void Send(int channel, CanMsg canMsg)
        {
            // An out-of-range channel throws ArgumentOutOfRangeException. The message takes the
            // channel it is sent on.
            canMsg.Channel = channel;
            _deviceList[channel].SendCan(canMsg.getData());
        }
    }
}
