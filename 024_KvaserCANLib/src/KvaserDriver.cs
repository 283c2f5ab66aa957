/*
 * Wraps the imported Kvaser CANlib native calls behind the IDriver interface as one lazily created
 * shared instance. InitializeBool loads the library and reports load failures as false. After
 * that, getDeviceList asks for the channel count and builds a CKvaserDevice for each channel. The
 * query helpers read native results through StringBuilder buffers into ref parameters and turn any
 * non-OK canStatus into a KvaserHWException. The exception is a missing card, which yields zero or
 * an empty string. ReInitialize unloads and then reloads the library.
 */
using System;
using System.Collections.Generic;
using System.Text;

using CANLib;


namespace KvaserCANLib
{
    public class KvaserDriver : IDriver
    {


        /// <summary>
        /// Holds the shared driver; it stays null until Instance is first read, and the private
        /// constructor leaves Instance as the only way to create it.
        /// </summary>
        private static KvaserDriver instance = null;
        private KvaserDriver() { }

        public static KvaserDriver Instance
        {
            get
            {
                if (instance == null)
                {
                    instance = new KvaserDriver();
                }
                return instance;
            }
        }
        

        private void Initialize()
        {
            MyImportedKvaserDll.canInitializeLibrary();
        }
        /// <summary>
        /// Only the three caught exception types become false; any other exception from loading
        /// still propagates to the caller.
        /// </summary>
        public bool InitializeBool()
        {
           try
           {
               Initialize();
           }
            //BadImageFormatException, DllNotFoundException, KvaserHWException
           catch (KvaserHWException)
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


        public void UnInitialize()
        {
            MyImportedKvaserDll.canUnloadLibrary();
        }

        public void ReInitialize()
        {
            // Unloading comes first so that the following initialize starts the library from a
            // fresh state.
            UnInitialize();
            Initialize();
        }

        public List<IDevice> getDeviceList()
        {
            List<IDevice> devlist = new List<IDevice>();
            // Channels are probed by index from 0 to count-1; with a count of 3, channels 0, 1 and
            // 2 are tried.
            int num = Instance.GetNumberOfChannels();
            for (int channel = 0; channel < num;channel++ )
            {
                CKvaserDevice dev = new CKvaserDevice(channel);
                // Devices not reported as plugged in are skipped, so the list can be shorter than
                // the channel count, and it is empty when the count is zero.
                if (dev.isPluggedIn)
                {
                    devlist.Add(dev);
                }
            }
            return devlist;
        }

        public void canGetErrorText(canStatus err, ref string buf)
        {

            StringBuilder tempString = new StringBuilder(100);
            // The builder's capacity of 100 is passed as the buffer length, which bounds the text
            // the native call may write.
            canStatus retVal = MyImportedKvaserDll._canGetErrorText(err, tempString , (uint)tempString.Capacity);
            // buf is assigned before the status check, so the caller keeps whatever text was
            // written even when an exception follows.
            buf = tempString.ToString();
            if (retVal != canStatus.canOK)
                throw new KvaserHWException("Error receiving ErrorText, " + retVal.ToString());
        }

        public void canGetChannelData(int channel, int item, ref uint data)
        {
            canStatus retVal = MyImportedKvaserDll._canGetChannelData_uint(channel, item, ref data, sizeof(uint));
            // A missing card is treated as "no data": data becomes 0 and no exception is thrown.
            if (retVal == canStatus.canERR_NOCARD)
            {
                data = 0;
                return;
            }
            else if (retVal != canStatus.canOK)
                throw new KvaserHWException("Error receiving ChannelData, " + retVal.ToString());
        }

        public void canGetChannelData(int channel, int item, ref UInt64 data)
        {
            canStatus retVal = MyImportedKvaserDll._canGetChannelData_uquad(channel, item, ref data, sizeof(UInt64));
            if (retVal == canStatus.canERR_NOCARD)
            {
                data = 0;
                return;
            }
            else if (retVal != canStatus.canOK)
                throw new KvaserHWException("Error receiving ChannelData, " + retVal.ToString());
        }
        public canStatus canGetChannelData(int channel, int item, ref string data)
        {
            StringBuilder tempString = new StringBuilder(1024);
            canStatus retVal = MyImportedKvaserDll._canGetChannelData_ansistring(channel, item, tempString, (uint)tempString.Capacity);
            data = tempString.ToString();
            // The text read above is replaced with an empty string for a missing card; the
            // returned status lets the caller tell this apart from a real canOK result.
            if (retVal == canStatus.canERR_NOCARD)
            {
                data = "";
            }
            else if (retVal != canStatus.canOK)
                throw new KvaserHWException("Error receiving ChannelData, " + retVal.ToString());
            return retVal;
        }

        public void canParamGetName(int index, ref string buffer, int maxlen)
        {
            StringBuilder tempString = new StringBuilder(1000);
            // The native buffer length comes from the builder's capacity of 1000.
            canStatus retVal = MyImportedKvaserDll._canParamGetName(index, tempString, tempString.Capacity);
            buffer = tempString.ToString();
            if (retVal != canStatus.canOK)
                throw new KvaserHWException("Error receiving ParamName, " + retVal.ToString());
        }
        public void canParamSetName(int index, string buffer)
        {
            StringBuilder tempString = new StringBuilder(buffer);
            canStatus retVal = MyImportedKvaserDll._canParamSetName(index, tempString);
            if (retVal != canStatus.canOK)
                throw new KvaserHWException("Error setting ParamName, " + retVal.ToString());
        }
        public void canParamFindByName(string name)
        {        
            canStatus retVal = MyImportedKvaserDll._canParamFindByName(new StringBuilder(name));
            if (retVal != canStatus.canOK)
                throw new KvaserHWException("Error Finding ParamName, " + retVal.ToString());
        }

        public  int GetNumberOfChannels()
        {
            int count = 0;
            // count starts at 0 and is filled through the ref parameter by the native call.
            canStatus retVal = MyImportedKvaserDll.canGetNumberOfChannels(ref count);
            if (retVal != canStatus.canOK)
                throw new KvaserHWException("Error receiving channels, " + retVal.ToString());
            return count;
        }
    }
}
