/*
 * Two exception types for the Castor USB device. CastorUSBException reports a failed write or an
 * invalid handle after opening. CastorUSBHWException reports failed driver setup and bus calls,
 * and faults in the read loop.
 */
using System;
using System.Runtime.Serialization;
using CANLib;

namespace CastorUSBLib
{
	[Serializable]
    public class CastorUSBException : CANException
    {
        public CastorUSBException() : base()
        {
        }

        public CastorUSBException(string message) : base(message)
        {
        }

        public CastorUSBException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected CastorUSBException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }

	/// <summary>
	/// ReadLoop catches only this type, and it raises onDeviceUnplugged when it does.
	/// </summary>
	[Serializable]
    public class CastorUSBHWException : CANHardwareException
    {
        public CastorUSBHWException() : base()
        {
        }

        public CastorUSBHWException(string message) : base(message)
        {
        }
    }
}
