/*
 * Wraps the Komodo native API as a CAN driver. InitializeBool counts attached devices, opens one
 * handle per device index and stores the handles in a shared array. getDeviceList then pairs each
 * found device's number with the handle at the same index to build device objects. UnInitialize
 * closes the open handles and clears the array. Initialization has to come before getDeviceList,
 * because the list reads the stored handles.
 */
using System;
using System.Collections.Generic;
using CANLib;

namespace KomodoCANLib
{
    public class KomodoDriver : IDriver
    {
        private int[] _handles;

        /// <summary>
        /// Created lazily on first access; the public constructor still allows separate instances,
        /// each with its own handles.
        /// </summary>
        private static KomodoDriver _instance;

        public KomodoDriver()
        {
        }

        public static KomodoDriver Instance
        {
            get
            {
                if (_instance == null)
                {
                    _instance = new KomodoDriver();
                }
                return _instance;
            }
        }

        /// <summary>
        /// Throws CANHardwareException when the native search reports zero or a negative count; the
        /// handle at index i comes from km_open(i).
        /// </summary>
        private void Initialize()
        {
            var num = GetNumberOfChannels();
            if (num <= 0)
            {
                //there is no Komodo present,
                //because the number of the Komodo devices is either 0 or negative.
                throw new CANHardwareException("Failed to initialize KomodoDevice");
            }
            _handles = new int[10];
            for (int i = 0; i < num; i++)
            {
                _handles[i] = KomodoApi.km_open(i);
            }
        }

        /// <inheritdoc />
        public bool InitializeBool()
        {
            // Turns any failure from Initialize, including the hardware exception, into false.
            try
            {
                Initialize();
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }
        /// <inheritdoc />
        public void UnInitialize()
        {
            if (_handles != null)
            {
                for (int i = 0; i < _handles.Length; i++)
                {
                    // Only positive handles are closed; zero or negative results from km_open are
                    // skipped.
                    if (_handles[i] > 0)
                    {
                        KomodoApi.km_close(_handles[i]);
                    }
                }
            }
            _handles = null;
        }

        /// <inheritdoc />
        public List<IDevice> getDeviceList()
        {
            List<IDevice> komodoDeviceList = new List<IDevice>();
            int num;
            const int N_REQUEST = 16; //maximum number of request.
            ushort[] handleIDs = new ushort[N_REQUEST];  //it should be larger than the number of channels in Komodo.
            uint[] noArray = new uint[N_REQUEST];
            // noArray receives the device numbers, which become each device's identifier string.
            num = KomodoApi.km_find_devices_ext(N_REQUEST, handleIDs, N_REQUEST, noArray);
            // Caps the count at 9, so 12 found devices yield 9 entries, indices 0 to 8.
            if (num >= 10)
                num = 9;
            for (int i = 0; i < num; i++)
            {
                var tempDevice = new KomodoDevice(Convert.ToString(noArray[i]), i, _handles[i]);
                komodoDeviceList.Add(tempDevice);
            }
            return komodoDeviceList;
        }
		
        /// <inheritdoc />
        public int GetNumberOfChannels()
        {
            const int N_REQUEST = 16;
            ushort[] handleIDs = new ushort[N_REQUEST];
            // Returns the native count of found devices, which Initialize uses as the number of
            // handles to open.
            return KomodoApi.km_find_devices(N_REQUEST, handleIDs);
        }
    }
}
