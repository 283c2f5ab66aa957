/*
 * Lists the Softing CAN Layer 2 channels and wraps each in a SoftingDevice, through one shared
 * driver object. GetChannels is the only call into the library: InitializeBool uses it as a probe
 * and turns its failures into false, and getDeviceList turns its result into devices indexed by
 * position.
 */
using CANL2dotNET;
using CANLib;
using System;
using System.Collections.Generic;

namespace SoftingCANLib
{
    /// <summary>
    /// Singleton IDriver for the Softing CAN Layer 2 interface. One device per network channel.
    /// </summary>
    public class SoftingDriver : IDriver
    {
        /// <summary>
        /// Size of the buffer handed to the channel query; the count the query reports is then used
        /// to trim that buffer.
        /// </summary>
        private const int MaxChannels = 64;

        private static SoftingDriver instance = null;

        private SoftingDriver()
        {
        }

        public static SoftingDriver Instance
        {
            get
            {
                if (instance == null)
                {
                    instance = new SoftingDriver();
                }
                return instance;
            }
        }

        /// <summary>
        /// Returns false when the driver is missing, built for the other bitness, or cannot list
        /// its channels.
        /// </summary>
        public bool InitializeBool()
        {
            try
            {
                GetChannels();
            }
            catch (CANHardwareException)
            {
                return false;
            }
            catch (DllNotFoundException)
            {
                return false;
            }
            catch (BadImageFormatException)
            {
                return false;
            }
            return true;
        }

        public List<IDevice> getDeviceList()
        {
            List<IDevice> devlist = new List<IDevice>();
            CHDSNAPSHOT[] channels = GetChannels();
            for (int i = 0; i < channels.Length; i++)
            {
                // The channel's position in the returned list becomes the device's index, so
                // indices run from 0 to count-1 with no gaps.
                devlist.Add(new SoftingDevice(channels[i].ChannelName, (uint)i, channels[i].u32Serialnumber));
            }
            return devlist;
        }

        private CHDSNAPSHOT[] GetChannels()
        {
            CHDSNAPSHOT[] channels = new CHDSNAPSHOT[MaxChannels];
            uint needed, count;
            int retVal = CANL2Channel.CANL2_get_all_CAN_channels((uint)channels.Length, out needed, out count, channels);
            if (retVal != 0)
                throw new CANHardwareException("CANL2_get_all_CAN_channels: " + retVal);
            // Drops the unused trailing slots: with 2 reported channels, the 64-slot buffer
            // shrinks to 2, so callers never see empty entries.
            Array.Resize(ref channels, (int)count);
            return channels;
        }
    }
}
