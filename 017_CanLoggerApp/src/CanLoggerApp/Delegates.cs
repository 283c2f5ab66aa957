using System;
using CANLib;

namespace CanLoggerApp
{
    /// <summary>
    /// An error to show the user, with the header of the box.
    /// </summary>
    public delegate void ErrorHandler(Exception ex, string errorHeader);

    /// <summary>
    /// Asks the main window to take every channel off the bus because of the device's error.
    /// </summary>
    [CLSCompliant(false)]
    public delegate void ErrorHaltRequestHandler(IDevice dev, string errorText);
}
