using System;
using System.Runtime.Serialization;

namespace CANopenLibrary
{
    /// <summary>
    /// Exception class for handling CANOpenSignal specific errors.
    /// </summary>
    [Serializable()]
    public class CANopenException : System.Exception
    {
        /// <summary>
        /// Default contructor.
        /// </summary>
        public CANopenException() : base() { }

        /// <summary>
        /// Contructor with message.
        /// </summary>
        /// <param name="message">Message to log.</param>
        public CANopenException(string message) : base(message) { }

        /// <summary>
        /// Constructor with message and inner exception.
        /// </summary>
        /// <param name="message">Message to log.</param>
        /// <param name="inner">Inner exception.</param>
        public CANopenException(string message, System.Exception inner) : base(message, inner) { }
        
        /// <summary>
        /// Protected default constructor.
        /// </summary>
        /// <param name="info">Serialization info.</param>
        /// <param name="context">Serialization context.</param>
        protected CANopenException(
            System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    }
}
