/*
 * Exception types for Vector driver errors. VectorException reports failed driver calls such as a
 * send or channel setup. VectorHWException, when thrown inside VectorDevice's threads, is reported
 * as the device being unplugged.
 */
using System;
using CANLib;
using System.Runtime.Serialization;
using vxlapi_NET;
namespace VectorCANLib
{
   [Serializable]
    public class VectorException : CANException
    {
        public VectorException() { }

        public VectorException(String message)
            : base(message)
        {
        }
        public VectorException(String message, Exception innerException)
            : base(message, innerException)
        {
        }
        protected VectorException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
   /// <summary>
   /// Offers only the empty and message-only constructors.
   /// </summary>
   [Serializable]
   public class VectorHWException : CANHardwareException
    {
        public VectorHWException(){}

        public VectorHWException(String message)
            : base(message)
        {
        }
    }
}
