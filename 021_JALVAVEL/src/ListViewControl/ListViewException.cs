using System;

namespace ListViewControl
{
/// <summary>
/// A class that represents a specific exception related to the ListView
/// </summary>
    public class ListViewException : ApplicationException
    {
        /// <summary>
        /// default constructor
        /// </summary>
        public ListViewException()
            : base() 
        {
        }
        /// <summary>
        /// constructor
        /// </summary>
        public ListViewException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// constructor
        /// </summary>
        public ListViewException(string message, Exception innerException)
            : base(message,innerException)
        {
        }
        /// <summary>
        /// constructor
        /// </summary>
        protected ListViewException(System.Runtime.Serialization.SerializationInfo info,
           System.Runtime.Serialization.StreamingContext context) 
            : base(info, context)
        {
        }
    }
}
