using System;
using System.Runtime.InteropServices;

namespace KomodoCANLib
{
    /// <summary>
    /// The km_api structures KomodoDevice reads and writes, and the device search calls
    /// KomodoDriver makes.
    /// </summary>
    public partial class KomodoApi
    {
        [StructLayout(LayoutKind.Sequential)]
        public struct km_can_info_t
        {
            public UInt64 timestamp;
            public UInt32 status;
            public UInt32 events;
            public km_can_ch_t channel;
            public UInt32 bitrate_hz;
            public byte host_gen;
            public byte rx_error_count;
            public byte tx_error_count;
            public UInt32 overflow_count;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct km_can_packet_t
        {
            public byte remote_req;
            public byte extend_addr;
            public byte dlc;
            public UInt32 id;
        }

        /// <summary>
        /// Fills devices with up to num_devices port numbers and returns how many ports exist.
        /// </summary>
        public static int km_find_devices(int num_devices, UInt16[] devices)
        {
            return KomodoDllApi.km_find_devices(num_devices, devices);
        }

        /// <summary>
        /// As km_find_devices, and fills unique_ids with each port's unique id.
        /// </summary>
        public static int km_find_devices_ext(int num_devices, UInt16[] devices, int num_ids, UInt32[] unique_ids)
        {
            return KomodoDllApi.km_find_devices_ext(num_devices, devices, num_ids, unique_ids);
        }
    }
}
