/*
 * Implements IDevice as an inert device that reports no bitrates, no sampling points, no CAN FD
 * and no silent mode, claims to be plugged in, and has no warnings. Every listen, bus, channel,
 * send and close call returns without doing anything. Its four events are declared but never
 * raised here, so subscribers receive nothing. Dispose writes a trace line on each call but runs
 * base cleanup only once.
 */
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace CANLib
{
    /// <summary>
    /// NOTE that this class will be used when the device has NOT yet been assigned using the "assign device" control
    /// </summary>
    public class UnAssignedDevice : IDevice
    {
        /// <summary>
        /// Name and SerialNumber are members of IDevice; these fixed values identify the inert
        /// device.
        /// </summary>
        public UnAssignedDevice()
        {
            Name = "UnAssigned";
            SerialNumber = "0";
        }

        /// <summary>
        /// Empty arrays, never null, so callers can iterate them without checks.
        /// </summary>
        public override string[] PossibleBitrates
        {
            get { return new string[0]; }
        }

        public override bool SupportsCanFD
        {
            get { return false; }
        }

        public override string[] PossibleCanFdNominalBitrates
        {
            get { return new string[0]; }
        }

        public override string[] PossibleCanFdDataBitrates
        {
            get { return new string[0]; }
        }

        public override string[] GetPossibleSamplingPoints(string BitRateString)
        {
            return new string[0];
        }

        public override bool SupportsSilentMode
        {
            get { return false; }
        }

        /// <summary>
        /// Always true, so any plug-in check sees a connected device, and CheckPluggedIn has
        /// nothing to do.
        /// </summary>
        public override bool isPluggedIn
        {
            get { return true; }
        }

        public override void CheckPluggedIn()
        {
        }

        public override bool HasWarnings
        {
            get { return false; }
        }

        public override string Warnings
        {
            get { return ""; }
        }

        public override event ForceCANtraceToGoOffBus forceCANtraceToGoOffBusHandle;

        public override event CANChipStateChangeDelegate onCANChipStateChange;

        public override event DeviceUnplugged onDeviceUnplugged;

        public override event NewCanMsgDelegate CanMessageEvent;

        public override void RequireChipStateEvent()
        {
        }

        public override void StartListening()
        {
        }

        public override void GoOnBus()
        {
        }

        public override void GoOffBus()
        {
        }

        public override void StopListening()
        {
        }

        public override void SendCan(CanMessageData msg)
        {
        }

        public override void OpenChannel()
        {
        }

        public override void Close()
        {
        }

        private bool _disposed = false;

        protected override void Dispose(bool disposing)
        {
            System.Diagnostics.Trace.WriteLine("UnAssignedDevice::Dispose(" + disposing.ToString() + ")");

            // A second Dispose stops here, so base.Dispose runs once; the trace line above still
            // prints every time.
            if (_disposed) {
                return;
            }

            _disposed = true;

            base.Dispose(disposing);
        }

        /// <summary>
        /// Never assigned here, so ThreadsRunning always reports zero.
        /// </summary>
        private int m_threadsRunning;

        public override int ThreadsRunning { get { return m_threadsRunning; } }

    } // end-of-class UnAssignedDevice
}
