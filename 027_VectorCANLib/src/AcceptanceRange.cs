/*
 * Holds a fixed pair of unsigned bounds, From and To, along with display text built from them. The
 * bounds can only be set through the constructor, while Show can be overwritten freely.
 */
using System;
using System.Linq;

namespace VectorCANLib
{
    public class AcceptanceRange
    {

        uint _From;
        uint _To;
        string _show;

        public AcceptanceRange()
        {
        }
        public AcceptanceRange(uint from, uint to)
        {
          
            _From = from;
            _To = to;
            // Both bounds are written in lowercase hex with two tabs between them, so 0x100 and
            // 0x1FF give "100\t\t1ff". The parameterless constructor leaves both bounds at 0 and
            // Show at null.
            _show = Convert.ToString(from,16) + "\t\t" + Convert.ToString(to,16);
        }

        /// <summary>
        /// Gets the M from.
        /// </summary>
        /// <value>From.</value>
        public uint From
        {
            get { return _From; }
        }

        /// <summary>
        /// Gets the M to.
        /// </summary>
        /// <value>To.</value>
        public uint To
        {
            get { return _To; }
        }

        public string Show
        {
            get { return _show; }
            set { _show = value; }
        }
    }
}
