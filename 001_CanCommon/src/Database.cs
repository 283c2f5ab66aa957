/*
 * Holds the settings for one CAN message database: its name, file, software channel, protocol and
 * an internal flag, along with a hashtable of message objects. Setting CanProtocol chooses the
 * frame protocol layer: J1939 gets a J1939ProtocolLayer and any other value gets an unknown layer.
 * Messages are counted and fetched by position through the hashtable.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Xml.Serialization;
using System.Windows.Forms;
using J1939;
using CANLib;

namespace CanCommon
{
    public class Database
    {
        private string _sName;
        private int _softwareChannel;
        private string _sFileName;
        private canProtocol _protocol;
        /// <summary>
        /// getMessageCount and getMessageAtIndex read this table, so it must be assigned before
        /// either is called.
        /// </summary>
        public Hashtable messsagaHashList;
        private CANLib.ICanFrameProtocolLayer _canFrameProtocolLayer;
        private Boolean _internal;

        /// <summary>
        /// Starts with the unknown layer, so CanFrameProtocolLayer has a value before any protocol
        /// is set.
        /// </summary>
        public Database()
        {
            _canFrameProtocolLayer = new CANLib.UnknownCanFrameProtocolLayer();
        }
 
        public CANLib.ICanFrameProtocolLayer CanFrameProtocolLayer
        {
            get { return _canFrameProtocolLayer; }
        }


        public bool IsInternal
        {
            get { return _internal; }
            set { _internal = value; }
        }
 
        public string DatabaseFilename
        {
            get { return _sFileName; }
            set { _sFileName = value; }
        }

        public canProtocol CanProtocol
        {
            get { return _protocol; }
            set { _protocol = value;
            if (_protocol == canProtocol.J1939)
                _canFrameProtocolLayer = new J1939ProtocolLayer();
            else
                _canFrameProtocolLayer = new CANLib.UnknownCanFrameProtocolLayer();
            }
        }

        public Database(DatabaseGridObj original)
        {
            this.DatabaseName = original.DatabaseName;
            this.DatabaseFilename = original.DatabaseFilename;
            // The grid's channel value goes through Convert.ToInt32, so text that is not a number
            // throws here.
            this._softwareChannel = Convert.ToInt32(original.SoftwareChannel);
            // Assigned through the property, so the frame layer matches the copied protocol.
            this.CanProtocol = original.CanProtocol;
            this._internal = false;
        }

        public Database(string Name, string FileName, int softwareChannel, canProtocol CANProtocol)
        {
            _sName = Name;
            _sFileName = FileName;
            _softwareChannel = softwareChannel;
            _internal = false;
            CanProtocol = CANProtocol;

        }
        public int getMessageCount()
        {
            return messsagaHashList.Count;
        }

        /// <summary>
        /// Steps the Values enumerator i+1 times. For example, i = 2 means one MoveNext and then
        /// two in the loop, which returns the third value. The order is the hashtable's own order,
        /// not the insertion order.
        /// </summary>
        internal DBCReader.CCanMessageObject getMessageAtIndex(int i)
        {
            IEnumerator enumerator = messsagaHashList.Values.GetEnumerator();
            enumerator.MoveNext();
            for (int j = 0; j < i; j++)
            {
                enumerator.MoveNext();
            }
            return (DBCReader.CCanMessageObject)enumerator.Current;
        }


        public string DatabaseName
        {
            get { return _sName; }
            set { _sName = value; }
        }

        public int SoftwareChannel
        {
            get { return _softwareChannel; }
            set { _softwareChannel = value; }
        }
    }

}
