/*
 * Opens the XL driver library, reads its configuration and wraps each CAN-capable channel in a
 * VectorDevice that shares one XLDriver; it also exposes the port-open, bus-on and bus-off calls.
 * InitializeBool must succeed first, because it opens the driver that getDeviceList and the
 * channel calls use. Every status other than success becomes a VectorHWException that names the
 * status.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using CANLib;
using vxlapi_NET;

namespace VectorCANLib
{
    /// <summary>
    /// Singleton IDriver over the XL driver library. One device per CAN channel in the driver
    /// configuration; each device opens its own port.
    /// </summary>
    public class VectorDriver : IDriver
    {
        private static VectorDriver instance = null;

        /// <summary>
        /// One XLDriver for the process; each VectorDevice built here is handed this same instance.
        /// </summary>
        private XLDriver _xlDriver = new XLDriver();
        private XLClass.xl_driver_config _driverConfig = new XLClass.xl_driver_config();

        private VectorDriver()
        {
        }

        public static VectorDriver Instance
        {
            get
            {
                if (instance == null)
                {
                    instance = new VectorDriver();
                }
                return instance;
            }
        }

        private void Initialize()
        {
            XLDefine.XL_Status status = _xlDriver.XL_OpenDriver();
            if (status != XLDefine.XL_Status.XL_SUCCESS)
                throw new VectorHWException("Error opening driver, " + status);
            // Reading the configuration straight away means a driver that opens but cannot report
            // its channels also counts as a failure.
            ReadDriverConfig();
        }

        /// <summary>
        /// Returns false when the driver library is missing, built for the other bitness, or fails
        /// to open.
        /// </summary>
        public bool InitializeBool()
        {
            try
            {
                Initialize();
            }
            catch (VectorHWException)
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

        private void ReadDriverConfig()
        {
            XLDefine.XL_Status status = _xlDriver.XL_GetDriverConfig(ref _driverConfig);
            if (status != XLDefine.XL_Status.XL_SUCCESS)
                throw new VectorHWException("Error reading driver configuration, " + status);
        }

        public List<IDevice> getDeviceList()
        {
            List<IDevice> devlist = new List<IDevice>();
            // Re-read on each call, so the list follows the driver's current configuration rather
            // than the one read at start-up.
            ReadDriverConfig();
            for (int i = 0; i < _driverConfig.channelCount; i++)
            {
                XLClass.xl_channel_config channel = _driverConfig.channel[i];
                // Channels without active CAN capability are skipped but still advance i, so a
                // device's index is its slot in the driver configuration, not its place in this
                // list.
                if ((channel.channelBusCapabilities & (uint)XLDefine.XL_BusCapabilities.XL_BUS_ACTIVE_CAP_CAN) != 0)
                {
                    devlist.Add(new VectorDevice(_xlDriver, channel, i));
                }
            }
            return devlist;
        }

        public uint GetDriverVersion()
        {
            return _driverConfig.dllVersion;
        }

        /// <summary>
        /// Opens a port on the channels of channelMask (appChannel is the channel's index in the
        /// driver configuration, which the mask already names). The driver writes back the channels
        /// granted init access.
        /// </summary>
        public void OpenChannel(ref int portHandle, uint appChannel, ref ulong channelMask)
        {
            // channelMask is passed as both the access mask and the permission mask, so on return
            // it holds only the channels granted init access; 256 is the receive queue size.
            XLDefine.XL_Status status = _xlDriver.XL_OpenPort(ref portHandle, Application.ProductName, channelMask, ref channelMask, 256,
                                                              XLDefine.XL_InterfaceVersion.XL_INTERFACE_VERSION, XLDefine.XL_BusTypes.XL_BUS_TYPE_CAN);
            if (status != XLDefine.XL_Status.XL_SUCCESS)
                throw new VectorHWException("Error opening port for channel " + appChannel + ", " + status);
        }

        public void ActivateChannel(int portHandle, ulong channelMask)
        {
            // Resetting the clock on activation restarts the port's timestamps from the moment it
            // goes on bus.
            XLDefine.XL_Status status = _xlDriver.XL_ActivateChannel(portHandle, channelMask, XLDefine.XL_BusTypes.XL_BUS_TYPE_CAN, XLDefine.XL_AC_Flags.XL_ACTIVATE_RESET_CLOCK);
            if (status != XLDefine.XL_Status.XL_SUCCESS)
                throw new VectorHWException("Error going on bus, " + status);
        }

        public void CloseChannel(int portHandle, ulong channelMask)
        {
            // This only takes the channels off bus; the port opened by OpenChannel stays open.
            XLDefine.XL_Status status = _xlDriver.XL_DeactivateChannel(portHandle, channelMask);
            if (status != XLDefine.XL_Status.XL_SUCCESS)
                throw new VectorHWException("Error going off bus, " + status);
        }
    }
}
