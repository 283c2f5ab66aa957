/*
 * Two exception types for the CAN library: CANException has message, inner-exception and
 * serialization constructors, and CANHardwareException takes an optional message. Both derive from
 * ApplicationException, so a catch for that base also catches them.
 */
using System;

namespace CANLib
{
    public class CANException : ApplicationException
    {
        public CANException()
        {
        }

        public CANException(String message)
            : base(message)
        {
        }

        public CANException(String message, Exception innerException)
            : base(message, innerException)
        {
        }

        protected CANException(System.Runtime.Serialization.SerializationInfo info,
                               System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }
    }

    public class CANHardwareException : ApplicationException
    {
        public CANHardwareException()
        {
        }

        public CANHardwareException(string message)
            : base(message)
        {
        }
    }
}
