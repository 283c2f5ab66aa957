/*
 * Wraps a CanMessageData record behind int, short, double, bool and byte-array properties that
 * read and write straight through to it. Internal callers can wrap an existing record, or take the
 * record back with getData when it is sent.
 */
using CANLib;

namespace CanLoggerApp
{
    public class CanMsg
    {
        private CanMessageData m_msg;
        public CanMsg()
        {
            m_msg = new CanMessageData();
        }

        internal CanMsg(CanMessageData msg)
        {
            m_msg = msg;
        }

        internal CanMessageData getData()
        {
            return m_msg;
        }

        public int Channel
        {
            get { return m_msg.SoftwareChannel; }
            set { m_msg.SoftwareChannel = value; }
        }

        public int Id
        {
            get { return (int)m_msg.CanId_29bit; }
            set { m_msg.CanId_29bit = (uint)value; }
        }

        public short Dlc
        {
            get 
            {
                // Dlc is unsigned in the record, and anything above short's maximum is clamped: a
                // stored 40000 reads as 32767 instead of wrapping to a negative number.
                if (m_msg.Dlc > 32767)
                    return 32767;
                return (short)m_msg.Dlc; 
            }
            set 
            { 
                m_msg.Dlc = (uint)value; 
            }
        }

        public double TimeStamp
        {
            get { return m_msg.Time; }
            set { m_msg.Time = value; }
        }

        public bool IsErrorFrame
        {
            get { return m_msg.isErrorFrame; }
            set { m_msg.isErrorFrame = value; }
        }

        public bool IsExtendedId
        {
            get { return m_msg.isExtended; }
            set { m_msg.isExtended = value; }
        }

        public bool IsRtr
        {
            get { return m_msg.isRemoteFrame; }
            set { m_msg.isRemoteFrame = value; }
        }

        public bool IsTxAck
        {
            get { return m_msg.IsTx; }
            set 
            { 
                // Setting the flag also keeps the TXRX text in step, so true writes "Tx" and false
                // writes "Rx".
                m_msg.IsTx = value;
                if (value)
                    m_msg.TXRX = "Tx";
                else
                    m_msg.TXRX = "Rx";
            }
        }

        public byte[] Data
        {
            get { return m_msg.CanData; }
            set { m_msg.CanData = value; }
        }

        internal void Copy(CanMsg inValue)
        {
            // Copies from the other message's record into this one, and the record's own Copy
            // decides which fields are taken.
            m_msg.Copy(inValue.m_msg);
        }
    }
}
