/*
 * Pairs a port number with its value as two unsigned 32-bit fields.
 */
using System;

namespace CastorUSBLib
{
	public struct canUserIoPortData
	{
		public UInt32 portNo;
		public UInt32 portValue;
	}
}
