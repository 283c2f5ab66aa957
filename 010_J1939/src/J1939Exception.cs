/*
 * Base exception for the J1939 library, with the usual four constructors, including the protected
 * one that rebuilds an instance during serialization.
 */
using System;


namespace J1939
{
	[Serializable]
	public class J1939Exception : Exception
	{
		public J1939Exception()
		{
		}
		public J1939Exception(string message) : base(message)
		{
		}
		public J1939Exception(string message, Exception inner) : base(message, inner)
		{
		}

		protected J1939Exception(
			System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{
		}
	}
}
