using System;

namespace Lormetro.Licensor
{
    /// <summary>
    /// The licence found for one device. Type 0 is a full licence, 1 none, 2 a demo. Part of the
    /// stand-in for the maker's licensing (see CANLib.License), which finds none.
    /// </summary>
    public class License
    {
        public int Type = 1;

        /// <summary>
        /// Time left of a demo licence; none without one.
        /// </summary>
        public TimeSpan timeLeft()
        {
            return TimeSpan.Zero;
        }
    }
}
