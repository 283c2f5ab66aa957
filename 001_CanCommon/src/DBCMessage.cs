/*
 * Pairs a CAN message definition with a software channel number. The copy constructor from another
 * DBCMessage carries the channel over, and the channel-taking constructor sets it. The others
 * leave it at zero.
 */
namespace CanCommon
{
    using DBCReader;

    public class DBCMessage : CCanMessageObject
    {
        int _softwareChannel;

        public DBCMessage()
        {
        }

        public DBCMessage(CCanMessageObject org)
            : base(org)
        {
        }

        public DBCMessage(bool isNullReference)
            : base(isNullReference)
        {
        }

        public DBCMessage(DBCMessage org)
            : base(org)
        {
            this.SoftwareChannel = org.SoftwareChannel;
        }

        /// <summary>
        /// Only these five values reach the base constructor: the 32-bit ID also serves as the ID
        /// string and the DLC is passed as text.
        /// </summary>
        public DBCMessage(CCanMessageObject org, int softwareChannel)
            : base(org.ICANID_32bit.ToString(),  //STRCANID
                org.STRMESSAGE,  //STRMESSAGE
                org.STRSENDINGNODE,  // STRSENDINGNODE
                org.ICANID_32bit,  //ICANID_32bit
                org.Dlc.ToString())  //LDATA
        {
            _softwareChannel = softwareChannel;
        }

        public int SoftwareChannel
        {
            get { return _softwareChannel; }
            set { _softwareChannel = value; }
        }
    }
}
