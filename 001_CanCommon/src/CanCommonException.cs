/*
 * Serializable exception type for this library, with the usual message and inner-exception
 * constructors plus the protected serialization constructor needed to rebuild it from serialized
 * data.
 */
using System;
using System.Runtime.Serialization;


namespace CanCommon
{
    /// <summary>
    /// A CanCommonException can be thrown if something goes wrong
    /// </summary>
    [Serializable]
    public class CanCommonException : Exception
    {
        public CanCommonException()
            : base()
        {
        }

        public CanCommonException(string message)
            : base(message)
        {
        }

        public CanCommonException(string message, Exception inner)
            : base(message, inner)
        {
        }

        protected CanCommonException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
