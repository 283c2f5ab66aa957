/*
 * Static wrappers that forward each call to the native Komodo library through KomodoDllApi, so
 * KomodoDevice never calls the imports directly. The channel and power enums are cast to the plain
 * ints the imports take, and most status codes come back unchanged. The one exception is
 * km_find_devices, which reduces the device count to a bool. The constants here are the feature
 * bits, option and timer rate that KomodoDevice passes in or uses with these calls.
 */
using System;
using System.Runtime.InteropServices;

namespace KomodoCANLib
{
    public partial class KomodoApi
    {
        /// <summary>
        /// Bits 3 to 5 belong to channel A and bits 6 to 8 to channel B. So (1 &lt;&lt; 3) is 8, (1
        /// &lt;&lt; 5) is 32 and (1 &lt;&lt; 8) is 256. Callers OR these into one mask for
        /// km_acquire.
        /// </summary>
        public const UInt32 KM_FEATURE_CAN_A_ISO_ACTIVE = (1 << 3);     // Acquire: ISO Active mode on CAN A 
        public const UInt32 KM_FEATURE_CAN_A_ISO_PASSIVE = (1 << 4);     // Acquire: ISO Passive mode on CAN A 
        public const UInt32 KM_FEATURE_CAN_A_AUTO_BITRATE = (1 << 5);     // Acquire: Automatic Bitrate Detect on CAN A
        public const UInt32 KM_FEATURE_CAN_B_ISO_ACTIVE = (1 << 6);     // Acquire: ISO Active mode on CAN B
        public const UInt32 KM_FEATURE_CAN_B_ISO_PASSIVE = (1 << 7);     // Acquire: ISO Passive mode on CAN B
        public const UInt32 KM_FEATURE_CAN_B_AUTO_BITRATE = (1 << 8);     // Acquire: Automatic Bitrate Detect on CAN B

        /// <summary>
        /// Option value passed to km_can_configure when KomodoDevice opens a channel.
        /// </summary>
        public const UInt32 KM_CAN_OPTION_AUTO_BITRATE_SCALE = 1;

        /// <summary>
        /// Timestamp ticks per second. KomodoDevice divides a tick difference by this value, so
        /// 50,000,000 ticks is 1.0 s and 25,000 ticks is 0.5 ms.
        /// </summary>
        public const int KM_TIMER_FREQ = 50000000;

        /// <summary>
        /// The channel enum is cast to its int value, so A becomes 0 and B becomes 1.
        /// </summary>
        public static int km_can_bitrate(int handle, km_can_ch_t ch, UInt32 bitrate)
        {
            return KomodoDllApi.km_can_bitrate(handle, (int)ch, bitrate);
        }

        public static int km_disable(int handle)
        {
            return KomodoDllApi.km_disable(handle);
        }

        /// <summary>
        /// Returns true only when the count from the native wrapper is above zero, so no devices
        /// and a negative status both give false. list_length is overwritten with that count.
        /// </summary>
        public static bool km_find_devices([Out]int[] device_list, [In, Out] ref int list_length)
        {
            int ret = (KomodoDllApi.km_find_devices(device_list, ref list_length));
            return ret > 0;
        }

        public static int km_serial_number(int handle, out UInt64 serial_num)
        {
            return KomodoDllApi.km_serial_number(handle, out serial_num);
        }

        public static int km_open(int port_no)
        {
            return KomodoDllApi.km_open(port_no);
        }

        public static int km_close(int handle)
        {
            return KomodoDllApi.km_close(handle);
        }

        public static int km_enable(int handle)
        {
            return KomodoDllApi.km_enable(handle);
        }

        /// <summary>
        /// Power values reach the library as OFF 0, ON 1 and QUERY 2.
        /// </summary>
        public static int km_can_target_power(int handle, km_can_ch_t ch, km_power_t enable)
        {
            return KomodoDllApi.km_can_target_power(handle, (int)ch, (int)enable);
        }

        public static int km_can_halt(int handle)
        {
            return KomodoDllApi.km_can_halt(handle);
        }

        public static int km_can_configure(int handle, UInt32 opts)
        {
            return KomodoDllApi.km_can_configure(handle, opts);
        }

        public static int km_can_num_ports(int handle, out int num_ports)
        {
            return KomodoDllApi.km_can_num_ports(handle, out num_ports);
        }
        /// <summary>
        /// The returned status is what KomodoDevice stores as its bus state. The three timing bytes
        /// are written back through the refs.
        /// </summary>
        public static int km_can_query_bus_state(int handle, 
                                                 km_can_ch_t ch, 
                                                 ref byte timing_err_brp, ref byte timing_err_sjw, ref byte timing_err_tseg)
        {
            return KomodoDllApi.km_can_query_bus_state(handle, (int)ch, ref timing_err_brp, ref timing_err_sjw, ref timing_err_tseg);
        }

        public static int km_acquire(int handle, UInt32 request_flags)
        {
            return KomodoDllApi.km_acquire(handle, request_flags);
        }

        public static int km_release(int handle, UInt32 release_flags)
        {
            return KomodoDllApi.km_release(handle, release_flags);
        }
        /// <summary>
        /// The caller owns the data buffer, and num_bytes tells the library its size. KomodoDevice
        /// always passes an 8-byte array.
        /// </summary>
        public static int km_can_read(int handle, ref km_can_info_t info, ref km_can_packet_t packet, int num_bytes, byte[] data)
        {
            return KomodoDllApi.km_can_read(handle, ref info, ref packet, num_bytes, data);
        }

        public static int km_timeout(int handle, UInt32 timeout)
        {
            return KomodoDllApi.km_timeout(handle, timeout);
        }

        /// <summary>
        /// The packet goes to the library by reference. The data array is marshaled as its byte
        /// contents and num_bytes limits how many are sent.
        /// </summary>
        public static int km_can_async_submit(int handle, 
                                              km_can_ch_t ch, 
                                              Int32 opts, 
                                              km_can_packet_t packet, 
                                              int num_bytes, byte[] data)
        {
            return KomodoDllApi.km_can_async_submit(handle, (int)ch, opts, ref packet, num_bytes, data);
        }
        /// <summary>
        /// KomodoDevice calls this right after each submit with timeout_ms 0.
        /// </summary>
        public static int km_can_async_collect(int handle, UInt32 timeout_ms, ref UInt32 timestamp)
        {
            return KomodoDllApi.km_can_async_collect(handle, timeout_ms, ref timestamp);
        }

        /// <summary>
        /// KomodoDevice sets a latency of 20 ms here while opening a channel.
        /// </summary>
        public static int km_latency(int handle, UInt32 latency_ms)
        {
            return KomodoDllApi.km_latency(handle, latency_ms);
        }

        
    }
}
