using System;
using System.Collections.Generic;
using Peak.Can.Basic;


namespace PeakCANLib
{
    /// <summary>
    /// Singleton Implementation of the CANLib IDriver inteface for the PEAK-USB device
    /// </summary>
    public  class PeakDriver : CANLib.IDriver
    {
        /// <summary>
        /// Created lazily on first access to Instance and never released.
        /// </summary>
        private static PeakDriver instance;



        private PeakDriver()
        {
        }

        /// <summary>
        /// Instance of this class (Singleton)
        /// </summary>
        public static PeakDriver Instance
        {
            get
            {
                if (instance == null)
                {
                    instance = new PeakDriver();
                }
                return instance;
            }
        }

        

        /// <summary>
        /// Perform a Temporary Initialization
        /// </summary>
        private void Initialize()
        {
            // Probes the driver by briefly opening USB channel 1 at 1 Mbit/s and closing it again.
            var result = PCANBasic.Initialize(PCANBasic.PCAN_USBBUS1, TPCANBaudrate.PCAN_BAUD_1M);
            if (result == TPCANStatus.PCAN_ERROR_NODRIVER) //This error code is returned when no driver has been installed
            {
                PCANBasic.Uninitialize(PCANBasic.PCAN_USBBUS1);
                throw new DllNotFoundException();
            }
            // Any status other than OK, such as no driver, a busy or absent channel 1, or an
            // illegal client, becomes DllNotFoundException. InitializeBool reports that as false.
            if ((result != TPCANStatus.PCAN_ERROR_OK) || (result == TPCANStatus.PCAN_ERROR_ILLCLIENT))
            {
                PCANBasic.Uninitialize(PCANBasic.PCAN_USBBUS1);
                throw new DllNotFoundException();
            }
            PCANBasic.Uninitialize(PCANBasic.PCAN_USBBUS1);
        }

        /// <summary>
        /// Perform a temporary driver initialization
        /// </summary>
        /// <returns>True if successful, false otherwise.</returns>
        public bool InitializeBool()
        {
            try
            {
                Initialize();
            }
            catch (PeakException)
            {
                return false;
            }
            catch (DllNotFoundException)
            {
                //DLL is not installed on the system
                return false;
            }
            catch (BadImageFormatException)
            {
                // Thrown when the native PCAN-Basic DLL does not match the process bitness.
                return false;
            }
            return true;
        }

        /// <summary>
        /// Deinitvalitize the diver (not supported currently)
        /// </summary>
        public void UnInitialize()
        {
            //Not supported currently
        }


        /// <summary>
        /// Returns a list of IDevice objects that represent the connected CAN devices
        /// </summary>
        /// <returns>List of PeakDevice objects</returns>
        public List<CANLib.IDevice> getDeviceList()
        {
            List<CANLib.IDevice> devices = new List<CANLib.IDevice>();
            // Check which plug-and-play channels are available.
            UInt32 isPluggedIn;
            // Index i becomes the channel number in the device name, so PCAN_USBBUS1 is "Channel
            // 0".
            for (int i = 0; i < handlesArray.Length; i++)
            {
                // Only channels reported as available are listed. Channels that fail the query or
                // are in any other state are skipped. The size 4 matches the UInt32 buffer.
                if (PCANBasic.GetValue(handlesArray[i], TPCANParameter.PCAN_CHANNEL_CONDITION, out isPluggedIn, 4) == TPCANStatus.PCAN_ERROR_OK && isPluggedIn == PCANBasic.PCAN_CHANNEL_AVAILABLE)
                {
                    PeakDevice found = new PeakDevice(handlesArray[i], i);
                    devices.Add(found);

                }
            }
            return devices;

        }

        /// <summary>
        /// Array of all possible PCAN-USB handles.
        /// </summary>
        public static byte[] handlesArray = {
                                     PCANBasic.PCAN_USBBUS1,
                                     PCANBasic.PCAN_USBBUS2,
                                     PCANBasic.PCAN_USBBUS3,
                                     PCANBasic.PCAN_USBBUS4,
                                     PCANBasic.PCAN_USBBUS5,
                                     PCANBasic.PCAN_USBBUS6,
                                     PCANBasic.PCAN_USBBUS7,
                                     PCANBasic.PCAN_USBBUS8
        };


    }
}
