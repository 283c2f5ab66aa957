/*
 * Defines a serializable exception type with the usual message and inner-exception constructors,
 * adding no state of its own beyond the base Exception.
 */
using System;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace CANLib
{
    [Serializable]
    public class InvalidNumberBaseException : Exception
    {
        public InvalidNumberBaseException()
        {
        }

        public InvalidNumberBaseException(string message)
            : base(message)
        {
        }

        public InvalidNumberBaseException(string message, Exception inner)
            : base(message, inner)
        {
        }

        /// <summary>
        /// Called during deserialization; since no fields are added, the base constructor restores
        /// all state.
        /// </summary>
        protected InvalidNumberBaseException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
