/*
 * Holds one node name read from a BU_ statement; CDBCReader stores these keyed by that same name.
 */
using System;

namespace DBCReader
{
    public class CSendingNode
    {
        private String _sendingNodeName;

        public CSendingNode(String sendingNodeName)
        {
            this.SendingNodeName = sendingNodeName;
        }
        public String SendingNodeName
        {
            get { return _sendingNodeName; }
            set { _sendingNodeName = value; }
        }


    }

}
