/*
 * Records the state of a CAN controller channel: its chip state, receive and transmit error
 * counts, channel number and the time the values were taken. All members are plain settable
 * properties except STATEINFOSTRING, which is derived from CHIPSTATE on each read for display.
 */
namespace CANLib
{
    public class ChipInfo
    {
        /// <summary>
        /// Error counters as reported for the channel; this class does not check their range.
        /// </summary>
        private int rxErrCount;

        private int txErrCount;

        private int channel;

        /// <summary>
        /// Time the values were taken, in whatever unit the setter of TIMESTAMP uses.
        /// </summary>
        private double timeStamp;

        private ECHIPSTATE theChipState;

        public ChipInfo()
        {
        }

        public ECHIPSTATE CHIPSTATE
        {
            get
            {
                return theChipState;
            }
            set
            {
                theChipState = value;
            }
        }

        public string STATEINFOSTRING
        {
            get
            {
                // Maps each listed ECHIPSTATE value to its display label; any other value, such as
                // one cast from an unlisted integer, yields "na".
                switch (theChipState)
                {
                    case ECHIPSTATE.ACTIVE:
                        return "Active";
                    case ECHIPSTATE.BUSOFF:
                        return "Bus Off";
                    case ECHIPSTATE.ERROR:
                        return "Error";
                    case ECHIPSTATE.OTHER_ERROR:
                        return "Other Error";
                    case ECHIPSTATE.PASSIVE:
                        return "Passive";
                    case ECHIPSTATE.WARNING:
                        return "Warning";
                    default:
                        return "na";
                }
            }
        }

        public int RXERRCOUNT
        {
            get
            {
                return rxErrCount;
            }
            set
            {
                rxErrCount = value;
            }
        }

        public int TXERRCOUNT
        {
            get
            {
                return txErrCount;
            }
            set
            {
                txErrCount = value;
            }
        }

        public int CHANNEL
        {
            get
            {
                return channel;
            }
            set
            {
                channel = value;
            }
        }

        public double TIMESTAMP
        {
            get
            {
                return timeStamp;
            }
            set
            {
                timeStamp = value;
            }
        }
    }
}
