/*
 * Exception type for node-scanner errors, deriving from CANopenException and passing each
 * constructor, including the serialization one, unchanged to the base.
 */
using System;
using System.Runtime.Serialization;

namespace CANopenLibrary
{
	[Serializable()]	public class CANopenNodeScannerException : CANopenException
	{
		public CANopenNodeScannerException() : base()
		{
		}

		public CANopenNodeScannerException(string message) : base(message)
		{
		}

		public CANopenNodeScannerException(string message, Exception inner) : base(message, inner)
		{
		}

		protected CANopenNodeScannerException(SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}
	}
}
