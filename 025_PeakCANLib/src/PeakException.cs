using System;
using CANLib;

namespace PeakCANLib
{
    /// <summary>
    /// Raised when a send fails while the device is still present.
    /// </summary>
    [Serializable]
    public class PeakException : CANException
    {
        public PeakException() { }
        public PeakException(string message) : base(message) { }
        public PeakException(string message, Exception innerException) : base(message, innerException) { }
        protected PeakException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    }

    /// <summary>
    /// Raised for hardware-level failures; the read thread reports it as the device being unplugged.
    /// </summary>
    [Serializable]
    public class PeakHWException : CANHardwareException
    {
        public PeakHWException() : base() { }
        public PeakHWException(string message) : base(message) { }
    }
}
