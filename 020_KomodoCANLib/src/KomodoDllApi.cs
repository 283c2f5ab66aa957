/*
 * Declares the native entry points of the Komodo library with P/Invoke, plus one managed overload
 * that adapts device discovery to int arrays. Every import names an absolute DLL path, so the
 * library loads from that location on the first call, and a call fails if the file is not there.
 * The class has default (internal) access and is reached through KomodoApi.
 */
using System;
using System.Runtime.InteropServices;

namespace KomodoCANLib
{
    //Use actual DLL path to load the dll
    class KomodoDllApi
    {
        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]

        public static extern int km_can_bitrate(int handle, int ch, UInt32 bitrate);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        
        public static extern int km_disable(int handle);

        /// <summary>
        /// Allocates a ushort buffer of list_length entries and asks the library to fill it. It
        /// then copies entries widened to int, up to the smallest of the returned count,
        /// list_length and device_list's length. list_length becomes the native count even when
        /// fewer entries were copied. For example, capacity 4 with 6 found copies 4 and sets
        /// list_length to 6. A negative list_length makes the array allocation throw.
        /// </summary>
        public static int km_find_devices([Out] int[] device_list, 
                                                 [In, Out] ref int list_length)
        {
            ushort[] devices = new ushort[list_length];
            int count = km_find_devices(list_length, devices);
            for (int i = 0; i < count && i < list_length && device_list != null && i < device_list.Length; i++)
                device_list[i] = devices[i];
            list_length = count;
            return count;
        }

        /// <summary>
        /// This native overload differs from the wrapper above by its parameter types: a capacity
        /// plus a UInt16 buffer. The import fills the buffer and returns a count.
        /// </summary>
        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_find_devices(int num_devices, [Out] UInt16[] devices);

        /// <summary>
        /// Like km_find_devices, but it also fills a parallel array of unique ids, sized by
        /// num_ids.
        /// </summary>
        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_find_devices_ext(int num_devices, [Out] UInt16[] devices, int num_ids, [Out] UInt32[] unique_ids);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_serial_number(int handle, out UInt64 serial_num);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_open(int port_no);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_close(int handle);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_enable(int handle);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_can_target_power(int handle, int ch, int enable);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_can_halt(int handle);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_can_configure(int handle, UInt32 opts);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_can_num_ports(int handle, out Int32 num_ports);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_can_query_bus_state(int handle, int ch, ref byte timing_err_brp, ref byte timing_err_sjw, ref byte timing_err_tseg);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_acquire(int handle, UInt32 request_flags);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_release(int handle, UInt32 release_flags);

        /// <summary>
        /// The byte array is blittable, so it is pinned during the call and the native code writes
        /// into it directly.
        /// </summary>
        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_can_read(int handle, ref KomodoApi.km_can_info_t info, ref KomodoApi.km_can_packet_t packet, int num_bytes, byte[] data);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_timeout(int handle, UInt32 timeout);

        /// <summary>
        /// The packet goes in by reference while the data bytes go as an array, with num_bytes
        /// limiting how many the library reads.
        /// </summary>
        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_can_async_submit(int handle, int ch, Int32 opts, ref KomodoApi.km_can_packet_t packet, int num_bytes, byte[] data);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_can_async_collect(int handle, UInt32 timeout_ms, ref UInt32 timestamp);

        [DllImport(@"C:\Program Files\Komodo CAN\km_api\km_api.dll")]
        public static extern int km_latency(int handle, UInt32 latency_ms);

    }
}
