/*
 * P/Invoke declarations for the native castorDriver.dll. Every call returns a canStatus code
 * except canGetVersion and canReadTimer, which return raw numbers. CastorUSBDevice gets a handle
 * from canOpenChannel and passes it to the bit-rate, ioctl, bus, read and write calls; canClose
 * releases it. If the DLL cannot be loaded, a call throws DllNotFoundException, which
 * CheckPluggedIn catches.
 */
using System;
using System.Runtime.InteropServices;
namespace CastorUSBLib 
{
	internal class MyImportedCastorUSBDll
	{
		[DllImport("castorDriver.dll")]
		public static extern canStatus canGetDescription(int channelNr, System.Text.StringBuilder chDescription);
		[DllImport("castorDriver.dll")]
		public static extern canStatus canInitializeLib();
		[DllImport("castorDriver.dll")]
		public static extern canStatus canSetAcceptanceFilters(int handle, UInt32 code, UInt32 mask, int is_extended);
		[DllImport("castorDriver.dll")]
		public static extern canStatus canSetBitRate(int handle, int BusSpeedConstant);
		[DllImport("castorDriver.dll")]
		public static extern canStatus canFlushTransmitQueue(int handle);
		[DllImport("castorDriver.dll")]
		public static extern canStatus canFlushReceiveQueue(int handle);
		[DllImport("castorDriver.dll")]
		public static extern canStatus canClose(int handle);
		[DllImport("castorDriver.dll")]
		public static extern canStatus canBusOn(int handle);
		[DllImport("castorDriver.dll")]
		public static extern canStatus canBusOff(int handle);
		[DllImport("castorDriver.dll")]
		public static extern canStatus canReadStatus(int handle, ref UInt32 flags);
		[DllImport("castorDriver.dll")]
		public static extern canStatus canReadHWErrorCounters(int handle, ref UInt32 txErr, ref UInt32 rxErr);
		/// <summary>
		/// SendCan passes the 29-bit identifier cast to int, the data array, the DLC and a flag
		/// built from CastorMSG bits.
		/// </summary>
		[DllImport("castorDriver.dll")]
		public static extern canStatus canWrite(int handle, int id, byte[] msg, UInt32 dlc, UInt32 flag);
		[DllImport("castorDriver.dll")]
		public static extern canStatus canRead(int handle,out int id, byte[] msg, out UInt32 dlc, out UInt32 flag, out UInt32 time);
		/// <summary>
		/// Blocks for up to timeout (ReadLoop passes 50) and copies data bytes into the caller's
		/// 41-byte buffer; castorERR_TIMEOUT means no frame arrived.
		/// </summary>
		[DllImport("castorDriver.dll")]
		public static extern canStatus canReadWait(int handle, out int id, byte[] msg, out UInt32 dlc, 
		out UInt32 flag, out UInt64 time, UInt32 timeout);
		/// <summary>
		/// ReadLoop calls this for each received frame while converting the timestamp to seconds.
		/// </summary>
		[DllImport("castorDriver.dll")]
		public static extern UInt64 canGetVersion();
		/// <summary>
		/// CastorUSBDevice.canIoCtl passes the open handle as channel, one UInt32 by reference, and
		/// a buflen of 1.
		/// </summary>
		[DllImport("castorDriver.dll")]
		public static extern canStatus canIoCtl(int channel, int func, ref UInt32 buf, int buflen);
		[DllImport("castorDriver.dll")]
		public static extern UInt32 canReadTimer(int hnd);
		/// <summary>
		/// Writes the new handle into handle; OpenChannel still rejects a negative handle even when
		/// the status is castorOK.
		/// </summary>
		[DllImport("castorDriver.dll")]
		public static extern canStatus canOpenChannel(int channel, ref int handle);
		[DllImport("castorDriver.dll")]
		public static extern canStatus canGetNumberOfChannels(ref int channelCount);
		/// <summary>
		/// HardwareSerialNumber passes the driver channel number with a 256-byte zeroed buffer and
		/// a length of 255, so the last byte stays NUL for IndexOf to find.
		/// </summary>
		[DllImport("castorDriver.dll")]
		public static extern canStatus canGetSerialNumber(int handle, byte[] msg, int length);
	} // end class MyImportedCastorUSBDll
} // end namespace CastorUSBLib
