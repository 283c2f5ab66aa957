/*
 * Provides the log-file library's IDriver implementation, whose three methods each throw a plain
 * Exception when called. None of them returns a value, so callers reach only the catch path.
 */
using CANLib;
using System;
using System.Collections.Generic;

namespace LoadLogFileCANLib
{
	public class LoadLogFileDriver : IDriver
	{
        private void Initialize()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public bool InitializeBool()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public List<IDevice> getDeviceList()
        {
            throw new Exception("The method or operation is not implemented.");
        }
    }
}
