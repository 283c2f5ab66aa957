/*
 * Exception for a value outside its allowed range; MultiPackageSession's setters throw it, and the
 * protocol engine's worker catches it and drops the frame that caused it.
 */
using System;


namespace J1939
{
	[Serializable]
	public class J1939BadParamException : J1939Exception
	{
		public J1939BadParamException()
		{
		}
		public J1939BadParamException(string message) : base(message)
		{
		}
		public J1939BadParamException(string message, Exception inner) : base(message, inner)
		{
		}

		protected J1939BadParamException(
			System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{
		}
	}
}
