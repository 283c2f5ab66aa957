/*
 * Kvaser-specific hardware exception that derives from CANHardwareException and passes its
 * constructor arguments straight to the base class.
 */
using System;
using CANLib;

namespace KvaserCANLib
{
    [Serializable]
    public class KvaserHWException : CANHardwareException
    {
        public KvaserHWException()
            : base()
        { }

        public KvaserHWException(string message)
            : base(message)
        { }
    }
}
