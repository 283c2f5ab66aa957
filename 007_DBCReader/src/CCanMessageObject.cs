/*
 * Holds one CAN message parsed from a DBC BO_ statement: its name, sending node, identifier, byte
 * count, comment and the signals that belong to it. CDBCReader builds each object with the
 * parameter constructor and fills the signal list through addSignalObjects. It then attaches
 * comments and value descriptions by looking the message up by identifier and the signal by name.
 * The copy constructor makes new signal objects, so changing a copy's signals leaves the source
 * message untouched.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;


namespace DBCReader
{
    public class CCanMessageObject
    {
        private Boolean m_bNullReference;
        private string m_strMessage;
        private string m_strSendingNode;
        private UInt32 _uiCanId_32bit;
        private string m_strComment;
        /// <summary>
        /// Signals are appended as parsed, then sorted by start bit in getParamFromBo; the
        /// index-based getters below depend on that order.
        /// </summary>
        private List<CSignalObject> m_mySignalObjects = new List<CSignalObject>();
        private string m_strBusType;
        private UInt32 _dlc;

        // ctor with parameter



        public CCanMessageObject(string strIdType, string strMessage, string strSendingNode, UInt32 uiCanId32bit, string dlc)
        {
            // Preset so that a sender given as "Vector__XXX" leaves an empty string here rather
            // than null.
            m_strSendingNode = String.Empty;
            STRMESSAGE = strMessage;
            if (!strSendingNode.Equals("Vector__XXX"))
                STRSENDINGNODE = strSendingNode;
            ICANID_32bit = uiCanId32bit;

            BusType = String.Empty;
            // A length that is not an unsigned integer, such as "" or "-1", sets Dlc to 0 instead
            // of throwing.
            if (!uint.TryParse(dlc, out _dlc))
                _dlc = 0;
        }
        public CCanMessageObject()
        {
            
            BusType = String.Empty;
            m_strComment = String.Empty;
            m_strMessage = String.Empty;
            m_strSendingNode = String.Empty;
        }
        public CCanMessageObject(bool nullReference )
        {
          
            BusType = String.Empty;
            m_strComment = String.Empty;
            m_strMessage = String.Empty;
            m_strSendingNode = String.Empty;
        }
        /// <summary>
        /// Copies the scalar values and builds a new CSignalObject for each signal, so the copy's
        /// list holds new objects in the same order.
        /// </summary>
        public CCanMessageObject(CCanMessageObject org)
        {
            this.BusType = org.BusType;
            this.ICANID_32bit = org.ICANID_32bit;
            this._dlc = org.Dlc;
            this.NULLREFERENCE = org.NULLREFERENCE;
            foreach (CSignalObject sigobj in org.SIGNALOBJLIST)
            {
                this.m_mySignalObjects.Add(new CSignalObject(sigobj));
            }
            this.STRCOMMENT = org.STRCOMMENT;
            this.STRMESSAGE = org.STRMESSAGE;
            this.STRSENDINGNODE = org.STRSENDINGNODE;
 

        }

        public UInt32 Dlc
        {
            get { return _dlc; }
            set { _dlc = value; }
        }
        public String BusType
        {
            get { return m_strBusType; }
            set { m_strBusType = value; }
        }
        public Boolean NULLREFERENCE
        {
            get { return m_bNullReference; }
            set { m_bNullReference = value; }
        }
        public string STRMESSAGE
        {
            get { return m_strMessage; }
            set { m_strMessage = value; }
        }
        public string STRSENDINGNODE
        {
            get { return m_strSendingNode; }
            set { m_strSendingNode = value; }
        }

        /// <summary>
        /// 2047 is the largest 11-bit identifier, so 2048 and above count as extended; an
        /// identifier with bit 31 set also counts.
        /// </summary>
        public bool IsExtendedId
        {
            get { return ICANID_32bit > 2047; }
        }

        /// <summary>
        /// Keeps the low 29 bits and drops any flag bits above them; for example 2147483748
        /// (0x80000064) gives 100.
        /// </summary>
        public UInt32 ICANID_29bit
        {
            get { return ( (_uiCanId_32bit)  & 0x1FFFFFFF); }
        }

        public UInt32 ICANID_32bit
        {
            get { return _uiCanId_32bit; }
            set { _uiCanId_32bit = value; }
        }

        public string STRCOMMENT
        {
            get { return m_strComment; }
            set { m_strComment = value; }
        }

        /// <summary>
        /// Returns the list itself, not a copy; callers that add to it or sort it change this
        /// message directly.
        /// </summary>
        public List<CSignalObject> SIGNALOBJLIST
        {
            get { return m_mySignalObjects; }
        }

        public void addSignalObjects(CSignalObject signalObject)
        {
            try
            {
                m_mySignalObjects.Add(signalObject);
            }
            catch (ArgumentException)
            {
                MessageBox.Show("\nA signal with the same name alredy exists\nFollowing signal will not be added to "
                                + ICANID_32bit.ToString() + " " + STRMESSAGE +
                                "\nSignal: " + signalObject.strSignalName +
                                "\nMultiplexed: " + signalObject.isMultiplexed.ToString() +
                                "\nMultiplextor: " + signalObject.isMultiPlextor.ToString() +
                                "\nMultiplextor Value: " + signalObject.MultiplexorValue.ToString()
                    );
            }
        }

        /// <summary>
        /// Each signal whose name equals signalObjectValue receives the pair of signalId and
        /// signalValue. The signal ignores a value it already holds, so the first description given
        /// for a value is kept.
        /// </summary>
        public void addSignalObjectValues(UInt32 signalId, string signalValue, string signalObjectValue)
        {
            try
            {
                foreach (CSignalObject m_mySignalObject in m_mySignalObjects)
                {
                    if (m_mySignalObject.strSignalName == signalObjectValue)
                    {
                        m_mySignalObject.addSignalObjectValues((int)signalId, signalValue);
                    }
                }
            }
            catch (SystemException)
            {
               
            }
        }

        /// <summary>
        /// The index follows the sorted list; an index outside 0 to count-1 throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        public CSignalObject getSignalObjectIndexAt(int i)
        {
            return SIGNALOBJLIST[i];
        }

        public int getSignalCount()
        {
            return m_mySignalObjects.Count;
        }

        /// <summary>
        /// A linear search that returns the first signal with an exactly equal name, or null when
        /// none matches, so callers must check for null.
        /// </summary>
        public CSignalObject getSignalObject(string signalName)
        {
            for (int i = 0; i < m_mySignalObjects.Count; i++)
            {

                if (m_mySignalObjects[i].strSignalName == signalName)
                {
                    return m_mySignalObjects[i];
                }


            }
            return null;
        }


    }
}
