/*
 * Derives an exception from CANHardwareException with no added members, so any handler that
 * catches the base type also catches this one.
 */
using CANLib;

namespace LoadLogFileCANLib
{
    public class LoadLogFileException : CANHardwareException
    {
        public LoadLogFileException()
            : base()
        {
        }

        // constructors
        public LoadLogFileException(string message)
            : base(message)
        {
        }
    }
}
