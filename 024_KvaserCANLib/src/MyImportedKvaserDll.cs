using System;
using System.Linq;
using System.Text;
using System.Runtime.InteropServices;

namespace KvaserCANLib
{
    /// <summary>
    /// Declarations only: every call goes straight to canlib32.dll. Where a call returns canStatus,
    /// 0 means success and negative values are errors, so each result needs checking.
    /// </summary>
    class MyImportedKvaserDll
    {
        /// <summary>
        /// Discards messages still waiting to be sent on this handle.
        /// </summary>
        [DllImport("canlib32.dll")]
        public static extern canStatus canFlushTransmitQueue(int handle);
        /// <summary>
        /// Discards received messages not yet read, so the next canRead sees only newer traffic.
        /// </summary>
        [DllImport("canlib32.dll")]
        public static extern canStatus canFlushReceiveQueue(int handle);
        [DllImport("canlib32.dll")]
        public static extern void canInitializeLibrary(); // Initializes CANlib, should be called before any other CANlib calls
        [DllImport("canlib32.dll")]
        public static extern canStatus canUnloadLibrary(); // Unloads CANlib
        [DllImport("canlib32.dll")]
        public static extern canStatus canClose(int handle); // Closes a CAN circuit established with canOpenChannel.
        /// <summary>
        /// Set bus parameters, output control and driver mode before going bus on. Older drivers
        /// reject those setters with canERR_NO_ACCESS while the bus is on.
        /// </summary>
        [DllImport("canlib32.dll")]
        public static extern canStatus canBusOn(int handle);
        [DllImport("canlib32.dll")]
        public static extern canStatus canBusOff(int handle);
        /// <summary>
        /// freq may also be one of the library's predefined bit rate codes. canTranslateBaud
        /// expands such a code into explicit timing values.
        /// </summary>
        [DllImport("canlib32.dll")] // Sets the speed of the CAN bus.
        public static extern canStatus canSetBusParams(int handle, int freq /* bit rate */, uint tseg1, uint tseg2, uint sjw, uint noSamp, uint syncmode);
        /// <summary>
        /// C# requires ref arguments to be initialised before the call; the driver overwrites them.
        /// </summary>
        [DllImport("canlib32.dll")] // Gets the bus parameters.
        public static extern canStatus canGetBusParams(int handle, ref int freq, ref uint tseg1, ref uint tseg2, ref uint sjw, ref uint noSamp, ref uint syncmode);
        [DllImport("canlib32.dll")]
        public static extern canStatus canSetBusOutputControl(int handle, uint drivertype);
        [DllImport("canlib32.dll")]
        public static extern canStatus canGetBusOutputControl(int handle, ref uint drivertype);
        [DllImport("canlib32.dll")]
        public static extern canStatus canAccept(int handle, int envelope, uint flag);
        // Read the CAN chip status (error counters + bus status)
        [DllImport("canlib32.dll")]
        public static extern canStatus canReadStatus(int handle, ref UInt32 flags);
        /// <summary>
        /// Arguments are ref, so initialise them (usually to 0). ovErr receives the overrun count.
        /// </summary>
        [DllImport("canlib32.dll")] // Gets the current RX and TX error counters from the chip
        public static extern canStatus canReadErrorCounters(int handle,
                                                             ref UInt32 txErr,
                                                             ref UInt32 rxErr,
                                                             ref UInt32 ovErr);
        /// <summary>
        /// msg must hold at least dlc bytes, because the driver reads that many from the array.
        /// PreserveSig = true is already the DllImport default, so this behaves like the other
        /// declarations.
        /// </summary>
        [DllImport("canlib32.dll", PreserveSig = true)]
        public static extern canStatus canWrite(int handle, int id, byte[] msg, uint dlc, uint flag);
        /// <summary>
        /// Blocks until the transmit queue has drained or timeout elapses.
        /// </summary>
        [DllImport("canlib32.dll")]
        public static extern canStatus canWriteSync(int handle, UInt32 timeout);
        /// <summary>
        /// Does not block: with nothing queued it returns canERR_NOMSG (-2). A byte[] is pinned
        /// rather than copied, so the driver writes straight into the caller's array, which must be
        /// allocated beforehand.
        /// </summary>
        [DllImport("canlib32.dll", PreserveSig = true)]
        public static extern canStatus canRead(int handle, out int id, byte[] msg, out uint dlc, out uint flag, out uint time);
        /// <summary>
        /// Like canRead but waits up to timeout for a message before returning an error status.
        /// </summary>
        [DllImport("canlib32.dll", PreserveSig = true)]
        public static extern canStatus canReadWait(int handle, out int id, byte[] msg, out uint dlc, out uint flag, out uint time, uint timeout);
        /// <summary>
        /// Takes only the message with this id and leaves the other queued messages in place.
        /// </summary>
        [DllImport("canlib32.dll")]
        public static extern canStatus canReadSpecific(int handle, int id, byte[] msg, out uint dlc, out uint flag, out uint time);
        [DllImport("canlib32.dll")]
        public static extern canStatus canReadSync(int handle, UInt32 timeout);
        /// <summary>
        /// Waits for a message with this id without removing it from the queue.
        /// </summary>
        [DllImport("canlib32.dll")]
        public static extern canStatus canReadSyncSpecific(int handle, int id, UInt32 timeout);
        /// <sumary>
        /// Read a message from the receive queue.
        /// </sumary>
        [DllImport("canlib32.dll")]
        public static extern canStatus canReadSpecificSkip(int hnd,
                                                            int id,
                                                            byte[] msg,
                                                            out uint dlc,
                                                            out uint flag,
                                                            out uint time);

        /// <summary>
        /// Events arrive as window messages posted to the given window handle.
        /// </summary>
        [DllImport("canlib32.dll")] // Sets up a notify callback that will be invoked when CAN events occur.
        public static extern canStatus canSetNotify(int handle, int aHWnd, uint aNotifyFlags);

        [DllImport("canlib32.dll")] // TranslateBaud converts a CAN bus baud rate code from one bit timing format to another.
        public static extern canStatus canTranslateBaud(ref int freq, ref uint tseg1, ref uint tseg2, ref uint sjw, ref uint nosamp, ref uint syncMode);
        /// <summary>
        /// bufsiz must not exceed the StringBuilder's Capacity, or the driver can write past the
        /// managed buffer.
        /// </summary>
        [DllImport("canlib32.dll", EntryPoint = "canGetErrorText", CharSet = CharSet.Ansi)] // Returns an error text for a status code.
        public static extern canStatus _canGetErrorText(canStatus err, StringBuilder buf, uint bufsiz);
        /// <summary>
        /// The major version is in the high byte and the minor in the low byte, for example 0x0203
        /// means 2.3.
        /// </summary>
        [DllImport("canlib32.dll")]
        public static extern UInt16 canGetVersion(); // Returns the CANlib version.
        /// <summary>
        /// The three overloads share one native entry point. buflen must match the referenced type:
        /// 4 here.
        /// </summary>
        [DllImport("canlib32.dll", EntryPoint = "canIoCtl")]
        public static extern canStatus _canIoCtl_uint(int handle, uint func, ref uint buf, uint buflen);
        /// <summary>
        /// buflen is 1 for a single byte.
        /// </summary>
        [DllImport("canlib32.dll", EntryPoint = "canIoCtl")]
        public static extern canStatus _canIoCtl_byte(int handle, uint func, ref byte buf, uint buflen);
        /// <summary>
        /// buflen is 8: canUserIoPortData holds two UInt32 fields.
        /// </summary>
        [DllImport("canlib32.dll", EntryPoint = "canIoCtl")]
        public static extern canStatus _canIoCtl_uipd(int handle, uint func, ref canUserIoPortData buf, uint buflen);
        /// <summary>
        /// Same time base as the time value returned by canRead.
        /// </summary>
        [DllImport("canlib32.dll")] // Read the message timer (set by CAN chip hardware).
        public static extern UInt32 canReadTimer(int hnd);
        /// <summary>
        /// Test for a negative result before using it as a handle. Casting it to canStatus names
        /// the error, for example -3 is canERR_NOTFOUND.
        /// </summary>
        [DllImport("canlib32.dll")] // Open a CAN channel. Returns a canStatus code if failed or a valid handle if succeeded.
        public static extern int canOpenChannel(int channel, int flags);
        /// <summary>
        /// Valid channel numbers run from 0 to channelCount - 1.
        /// </summary>
        [DllImport("canlib32.dll")]
        public static extern canStatus canGetNumberOfChannels(ref int channelCount);
        /// <summary>
        /// The first argument is a channel number, not a handle from canOpenChannel. bufsize is 4
        /// here.
        /// </summary>
        [DllImport("canlib32.dll", EntryPoint = "canGetChannelData")]
        public static extern canStatus _canGetChannelData_uint(int channel, int item, ref UInt32 data, UInt32 bufsize);
        /// <summary>
        /// bufsize is 8. Use this overload for 64-bit items such as the UPC number compared against
        /// EANnumber.
        /// </summary>
        [DllImport("canlib32.dll", EntryPoint = "canGetChannelData")]
        public static extern canStatus _canGetChannelData_uquad(int channel, int item, ref UInt64 data, UInt32 bufsize); // Gets channel data (UINT64).
        /// <summary>
        /// Suits only text items in ANSI form. bufsize must not exceed the StringBuilder's
        /// Capacity.
        /// </summary>
        [DllImport("canlib32.dll", EntryPoint = "canGetChannelData", CharSet = CharSet.Ansi)]
        // Gets channel data (ANSI string).
        public static extern canStatus _canGetChannelData_ansistring(int channel, int item, StringBuilder buf, UInt32 bufsize);
        // canSetDriverMode Sets the bus driver mode for a bus output control object.
        [DllImport("canlib32.dll")]
        public static extern canStatus canSetDriverMode(int hnd, int lineMode, int resNet);
        // canGetDriverMode gets the bus driver mode for a bus output control object.
        [DllImport("canlib32.dll")]
        public static extern canStatus canGetDriverMode(int hnd, ref int lineMode, ref int resNet); 
        // canGetVersionEx returns a version number from CANlib. canGetVersion() provides the same info but is much more limited. 
        [DllImport("canlib32.dll")]
        public static extern UInt32 canGetVersionEx(uint itemCode);
        // Event on receive.
        [DllImport("canlib32.dll")]
        public static extern canStatus canWaitForEvent([In] int hnd, UInt32 timeout);
            
        // Set bus parameters for C200
        [DllImport("canlib32.dll")]
        public static extern canStatus canSetBusParamsC200(int hnd, byte btr0, byte btr1);

        /////////////////////////////
        // Parameters handling
        /////////////////////////////
        // Returns the number of param entries
        [DllImport("canlib32.dll")]
        public static extern canStatus canParamGetCount();	

        // Saves all param entries to disk.
        [DllImport("canlib32.dll")]
        public static extern canStatus canParamCommitChanges();	

        // Deletes a parameter entry.
        [DllImport("canlib32.dll")]
        public static extern canStatus canParamDeleteEntry(int index);	

        // Creates a new param entry.
        [DllImport("canlib32.dll")]
        public static extern canStatus canParamCreateNewEntry();	

        // Swaps two entries.
        [DllImport("canlib32.dll")]
        public static extern canStatus canParamSwapEntries(int index1, int index2);

        // Gets the name for a parameter entry.
        [DllImport("canlib32.dll", EntryPoint = "canParamGetName", CharSet = CharSet.Ansi)]
        public static extern canStatus _canParamGetName(int index, StringBuilder buffer, int maxlen);

        // Gets the CAN channel for a parameter entry.
        [DllImport("canlib32.dll")]
        public static extern canStatus canParamGetChannelNumber(int index);

        // Gets the buprams for a parameter entry.
        [DllImport("canlib32.dll")]
        public static extern canStatus canParamGetBusParams(int index, ref int bitrate, ref UInt32 tseg1, ref UInt32 tseg2, ref UInt32 sjw, ref UInt32 noSamp);

        // Sets the name for a parameter entry.
        [DllImport("canlib32.dll", EntryPoint = "canParamSetName", CharSet = CharSet.Ansi)]
        public static extern canStatus _canParamSetName(int index, StringBuilder buffer);

        // Sets the CAN channel for a parameter entry.
        [DllImport("canlib32.dll")]
        public static extern canStatus canParamSetChannelNumber(int index, int channel);

        // Sets the busparams for a parameter enty.
        [DllImport("canlib32.dll")]
        public static extern canStatus canParamSetBusParams(int index, int bitrate, UInt32 tseg1, UInt32 tseg2, UInt32 sjw, UInt32 noSamp);

        // Finds a parameter entry with a named name.
        [DllImport("canlib32.dll", EntryPoint = "canParamFindByName", CharSet = CharSet.Ansi)]
        public static extern canStatus _canParamFindByName(StringBuilder name);

        ///////////////
        // Objbufs
        ///////////////


        // Frees all allocated object buffers on a certain handle.
        [DllImport("canlib32.dll")]
        public static extern canStatus canObjBufFreeAll(int handle);	

        // Allocates an object buffer for a given CAN channel.
        [DllImport("canlib32.dll")]
        public static extern canStatus canObjBufAllocate(int handle, int type);

        // Frees an allocated object buffer.
        [DllImport("canlib32.dll")]
        public static extern canStatus canObjBufFree(int handle, int idx);	

        // Writes an object buffer.
        [DllImport("canlib32.dll")]
        public static extern canStatus canObjBufWrite(int handle, int idx, int id, byte[] msg, UInt32 dlc, UInt32 flags);

        // Sets the dynamic filter for an object buffer
        [DllImport("canlib32.dll")]
        public static extern canStatus canObjBufSetFilter(int handle, int idx, UInt32 code, UInt32 mask);

        // Sets flags for an object buffer.
        [DllImport("canlib32.dll")]
        public static extern canStatus canObjBufSetFlags(int handle, int idx, UInt32 flags);

        // Enables an object buffer.
        [DllImport("canlib32.dll")]
        public static extern canStatus canObjBufEnable(int handle, int idx);	

        // Disables an object buffer.
        [DllImport("canlib32.dll")]
        public static extern canStatus canObjBufDisable(int handle, int idx);
    }
}
