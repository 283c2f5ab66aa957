/*
 * Keeps the process-wide set of CAN message databases and answers lookups by identifier, channel
 * and database name. SetAvailableChannels stores the channel list and places one generated
 * statistics database per channel at the front of the list. LoadDatabases clears everything,
 * rebuilds those statistics databases from the stored channels, then reads each DBC file into a
 * hashtable of messages keyed by translated identifier. Lookups walk the list in order, so
 * statistics databases are searched before file databases and the first match wins. One static
 * lock guards singleton creation and most list access.
 */
namespace CanCommon
{
    using DBCReader;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Windows.Forms;
    using SystemDefinitions;
    using CANLib;

    /// <summary>
    /// Singleton: the private constructor is reached only through the Instance getter, and every
    /// read of Instance takes syncRoot.
    /// </summary>
    public sealed class DataBasesManager
    {
        private static volatile DataBasesManager instance;
        /// <summary>
        /// Channel names last given to SetAvailableChannels. LoadDatabases reuses this array to
        /// rebuild the statistics databases, and only its length is read.
        /// </summary>
        private string[] _availableChannels;
        public static DataBasesManager Instance
        {
            get
            {
                lock (syncRoot)
                {
                    if (instance == null)
                    {
                        instance = new DataBasesManager();
                    }
                }

                return instance;
            }
        }

        // to hold available (selected) database lists
        private List<Database> _databaseLists = new List<Database>();
        // to hold all databases from allignment setting view
        private List<DatabaseGridObj> _databaseObjList = new List<DatabaseGridObj>();

        /// <summary>
        /// Starts with both lists empty and no channels. Until SetAvailableChannels or
        /// LoadDatabases runs, lookups give an empty message, false or null.
        /// </summary>
        private DataBasesManager()
        {
            Clear();
        }

        /// <summary>
        /// Replaces the generated statistics databases. Entry 0 of avChanels gets none; each later
        /// index i gets one for software channel i, inserted at position i - 1. For three channels,
        /// Internal1 and Internal2 land at indices 0 and 1, ahead of file databases. avChanels must
        /// not be null, since its Length is read.
        /// </summary>
        private void SetInternalMessagesDataBase(string[] avChanels)
        {
            // The lock is re-entrant, so calls from SetAvailableChannels and LoadDatabases that
            // already hold syncRoot do not block here.
            lock (syncRoot)
            {
                // first remove all exist internal Databases
                int count = 0;
                foreach (Database db in _databaseLists)
                {
                    if (db.IsInternal)
                        count++;
                }

                // Removing from the front relies on all internal databases sitting at the start of
                // the list, which the Insert below keeps true.
                _databaseLists.RemoveRange(0, count);

                // then insert new internal Databases in index 0
                for (int i = 0; i < avChanels.Length; i++)
                {
                    if (i > 0)
                    {
                        Database statisticDb = new Database();
                        statisticDb.IsInternal = true;
                        // StatisticCounterValues overwrites this name with "Internal" + i.
                        statisticDb.DatabaseName = "Internal Messages" + i;
                        statisticDb.SoftwareChannel = i;
                        statisticDb.DatabaseFilename = "Internal" + i;
                        CCanMessageObject canMessageObject;
                        // The message handed back through the out parameter is not used; only the
                        // hashtable filled into statisticDb matters.
                        StatisticCounterValues(ref statisticDb, out canMessageObject, i);
                        _databaseLists.Insert(i - 1, statisticDb);
                    }
                }
            }
        }

        /// <summary>
        /// Only tests that a file exists at the path; it does not open or parse it.
        /// </summary>
        public bool CheckIfDataBaseExist(string DBFileName)
        {
            if (File.Exists(DBFileName))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Resolves the message as GetMessageFromMessageList does and takes the signal at that
        /// position in its signal list. An unknown ID gives the empty message object, not null.
        /// </summary>
        public CSignalObject GetSignal(uint CanId_32bit, int Channel, int SignalNumber)
        {
            var msg = GetMessageFromMessageList(CanId_32bit, Channel);
            CSignalObject tempsig = msg.getSignalObjectIndexAt(SignalNumber);
            return tempsig;
        }

        /// <summary>
        /// Narrows the lookup to databases with exactly this name, then finds the signal by name
        /// within the message found.
        /// </summary>
        public CSignalObject GetSignal(string databaseName, string messageName, uint canId_32bit, int Channel, string signalName)
        {
            CCanMessageObject msgObject =
                GetMessageFromMessageList(canId_32bit, Channel, databaseName);
            return msgObject.getSignalObject(signalName);
        }

        public int GetSignalCount(uint CanId_32bit, int Channel)
        {
            CCanMessageObject msgObject =
                GetMessageFromMessageList(CanId_32bit, Channel);
            return msgObject.getSignalCount();
        }

        /// <summary>
        /// A database matches when its channel equals Channel or is -1. The ID is tried first
        /// through the primary translation, then the secondary one, and the first hit is returned.
        /// When nothing matches, a fresh empty CCanMessageObject comes back instead of null.
        /// </summary>
        public CCanMessageObject GetMessageFromMessageList(uint CanId_32bit, int Channel)
        {
            lock (syncRoot)
            {
                foreach (Database db in _databaseLists)
                {
                    // satistic info have channel == -1
                    if ((Channel == db.SoftwareChannel) || (db.SoftwareChannel == -1))
                    {
                        if (db.messsagaHashList.ContainsKey(db.CanFrameProtocolLayer.CanId_32_PrimaryDBCTranslation(CanId_32bit)))
                            return (CCanMessageObject)db.messsagaHashList[db.CanFrameProtocolLayer.CanId_32_PrimaryDBCTranslation(CanId_32bit)];
                        else if (db.messsagaHashList.ContainsKey(db.CanFrameProtocolLayer.CanId_32_SecondaryDBCTranslation(CanId_32bit)))
                            return (CCanMessageObject)db.messsagaHashList[db.CanFrameProtocolLayer.CanId_32_SecondaryDBCTranslation(CanId_32bit)];
                    }
                }

                // return empty object
                return new CCanMessageObject();
            }
        }

        /// <summary>
        /// Same search as the two-argument overload, limited to databases whose name equals
        /// databaseName by ordinal comparison. If several share the name, the first one in list
        /// order holding the ID wins.
        /// </summary>
        public CCanMessageObject GetMessageFromMessageList(uint canId_32bit, int channel, string databaseName)
        {
            lock (syncRoot)
            {
                foreach (Database db in _databaseLists)
                {
                    if (db.DatabaseName == databaseName)
                    {
                        // satistic info have channel == -1
                        if ((channel == db.SoftwareChannel) || (db.SoftwareChannel == -1))
                        {
                            if (db.messsagaHashList.ContainsKey(db.CanFrameProtocolLayer.CanId_32_PrimaryDBCTranslation(canId_32bit)))
                                return (CCanMessageObject)db.messsagaHashList[db.CanFrameProtocolLayer.CanId_32_PrimaryDBCTranslation(canId_32bit)];
                            else if (db.messsagaHashList.ContainsKey(db.CanFrameProtocolLayer.CanId_32_SecondaryDBCTranslation(canId_32bit))) 
                                return (CCanMessageObject)db.messsagaHashList[db.CanFrameProtocolLayer.CanId_32_SecondaryDBCTranslation(canId_32bit)];
                        }
                    }
                }

                // return empty object
                return new CCanMessageObject();
            }
        }

        /// <summary>
        /// Returns the live hashtable of the first database with this name, not a copy, or a new
        /// empty table when none matches. Unlike the other lookups it does not take syncRoot.
        /// </summary>
        internal Hashtable GetHashtable(string databaseName)
        {
            foreach (Database db in _databaseLists)
            {
                if (db.DatabaseName.Equals(databaseName))
                    return db.messsagaHashList;
            }

            return new Hashtable();
        }

        /// <summary>
        /// Converts the grid rows into Database objects and reloads from them, discarding every
        /// database loaded before.
        /// </summary>
        public void LoadDatabases(List<DatabaseGridObj> dbcList)
        {
            lock (syncRoot)
            {
                List<Database> newDbcCollection = new List<Database>();
                foreach (DatabaseGridObj obj in dbcList)
                {
                    newDbcCollection.Add(new Database(obj));
                }

                // Passing true clears both lists and rebuilds the statistics databases before any
                // file is read.
                LoadDatabases(newDbcCollection, true);
            }
        }

        /// <param name="firstClear">Whether to clear the existing DBCs first.</param>
        private void LoadDatabases(List<Database> dbcList, bool firstClear)
        {
            if (firstClear)
            {
                // Clear existing DBCs
                _databaseLists.Clear();
                _databaseObjList.Clear();
                // Requires SetAvailableChannels to have run first, because the stored channel
                // array is walked here.
                SetInternalMessagesDataBase(_availableChannels);
            }

            bool dbcFileRead;

            foreach (Database databaseObjItem in dbcList)
            {
                // Entries whose name contains "Internal" have no file to read. Entries whose file
                // is missing are skipped without any message.
                if (!databaseObjItem.DatabaseName.Contains("Internal") && CheckIfDataBaseExist(databaseObjItem.DatabaseFilename))
                {
                    CDBCReader newDBC = new CDBCReader();
                    dbcFileRead = newDBC.ReadFile(databaseObjItem.DatabaseFilename);

                    // An unreadable file is reported to the user and skipped; the remaining files
                    // still load.
                    if (!dbcFileRead)
                    {
                        MessageBox.Show("Database file: " + databaseObjItem.DatabaseFilename + "  is corrupted and not loaded.",
                            "Associate Database",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
                        continue;
                    }

                    // A fresh Database is built instead of reusing databaseObjItem, copying only
                    // channel, name and filename. The protocol is J1939 only when the file's
                    // ProtocolType attribute equals that text ignoring case; otherwise it is
                    // Undefined.
                    Database newDb = new Database();
                    newDb.messsagaHashList = new Hashtable();

                    newDb.SoftwareChannel = databaseObjItem.SoftwareChannel;
                    newDb.DatabaseName = databaseObjItem.DatabaseName;
                    newDb.DatabaseFilename = databaseObjItem.DatabaseFilename;

                    // set protocol type
                    if (newDBC.GetAttribute("ProtocolType").Equals("J1939", StringComparison.InvariantCultureIgnoreCase))
                        newDb.CanProtocol = canProtocol.J1939;
                    else
                        newDb.CanProtocol = canProtocol.Undefined;

                    // populate hashtable for loaded DBC file
                    for (int i = 0; i < newDBC.getMessageCount(); i++)
                    {
                        // A KeyNotFoundException while fetching or translating one message skips
                        // only that message; the loop goes on with the next index.
                        try
                        {
                            CCanMessageObject message = newDBC.getMessageAtIndex(i);
                            // Keys are the primary translation of each message's 32-bit ID. If two
                            // messages translate to the same key, the first one read stays and
                            // later ones are dropped.
                            if (!newDb.messsagaHashList.ContainsKey(newDb.CanFrameProtocolLayer.CanId_32_PrimaryDBCTranslation(message.ICANID_32bit)))
                                newDb.messsagaHashList.Add(newDb.CanFrameProtocolLayer.CanId_32_PrimaryDBCTranslation(message.ICANID_32bit), message);
                        }
                        catch (KeyNotFoundException)
                        {
                            ; // do nothing
                        }
                    }

                    // If the caller passed the manager's own list, appending would change the
                    // collection being enumerated and make the foreach throw, so nothing is added
                    // in that case.
                    if (!object.ReferenceEquals(dbcList, _databaseLists))
                    {
                        // Each loaded file gets both a Database entry and a matching grid row; the
                        // generated statistics databases get no grid row.
                        _databaseLists.Add(newDb);
                        _databaseObjList.Add(new DatabaseGridObj(newDb));
                    }
                }
            }
        }

        /// <summary>
        /// Fills StatisticList with four generated messages whose IDs are 0xFFFFFFFC to 0xFFFFFFFF,
        /// keyed by the raw ID rather than a translated one. Loads packs two 8-bit percentages into
        /// bits 0-7 and 8-15. Std, Ext and Error each pack two 32-bit unsigned counters into bits
        /// 0-31 and 32-63. With factor 1 and offset 0, every physical value equals its raw value.
        /// </summary>
        private static void StatisticCounterValues(ref Database StatisticList, out CCanMessageObject myMessage, int softwareChannel)
        {
            StatisticList.messsagaHashList = new Hashtable();
            StatisticList.SoftwareChannel = softwareChannel;
            StatisticList.DatabaseName = "Internal" + softwareChannel;
            //STATISTIC LOAD:
            CSignalObject SignalPercent = new CSignalObject();
            CSignalObject SignalPercentPeak = new CSignalObject();
            // myMessage is reassigned for each message, so the caller's out value ends as the last
            // one built, the Error message.
            myMessage = new CCanMessageObject();
            myMessage.BusType = "Statistic";
            myMessage.STRMESSAGE = "Loads";
            //BUSLOAD PERCENT BASED ON RTR FRAMES:
            SignalPercent = new CSignalObject();
            SignalPercent.SignalName = "Busload";
            SignalPercent.strUnit = "%";
            // The two percentages must not overlap: Busload takes bits 0-7, and PeakLoad starts at
            // bit 8.
            SignalPercent.iStartBit = 0;
            SignalPercent.iLength = 8;
            SignalPercent.dMaximum = 100;
            SignalPercent.dMinimum = 0;
            SignalPercent.dOffset = 0;
            SignalPercent.dFactor = 1;
            SignalPercent.DataType = 0; // unsigned
            SignalPercent.iFormat = 1;
            myMessage.SIGNALOBJLIST.Add(SignalPercent);

            // BUSLOAD PERCENT BASED ON RTR FRAMES PEAK VALUE:
            SignalPercentPeak = new CSignalObject();
            SignalPercentPeak.SignalName = "PeakLoad";
            SignalPercentPeak.strUnit = "%";
            SignalPercentPeak.iStartBit = 8;
            SignalPercentPeak.iLength = 8;
            SignalPercentPeak.dMaximum = 100;
            SignalPercentPeak.dMinimum = 0;
            SignalPercentPeak.dOffset = 0;
            SignalPercentPeak.dFactor = 1;
            SignalPercentPeak.DataType = 0; // unsigned
            SignalPercentPeak.iFormat = 1;
            myMessage.SIGNALOBJLIST.Add(SignalPercentPeak);

            // CAN ID PROPERTY
            myMessage.ICANID_32bit = 0xFFFFFFFC;

            // add this messge to hashtable
            StatisticList.messsagaHashList.Add(myMessage.ICANID_32bit, myMessage);

            //STD FRAMES:
            myMessage = new CCanMessageObject();
            // In Std and Ext, the per-second rate is the first signal at bit 0 and the running
            // total follows at bit 32.
            myMessage.BusType = "Statistic";
            myMessage.STRMESSAGE = "Std";

            CSignalObject Signal_Std_RxFrames = new CSignalObject();
            Signal_Std_RxFrames = new CSignalObject();
            Signal_Std_RxFrames.SignalName = "Std data";
            Signal_Std_RxFrames.strUnit = "fr/s";
            Signal_Std_RxFrames.iStartBit = 0;
            Signal_Std_RxFrames.iLength = 32;
            Signal_Std_RxFrames.dMaximum = 10000;
            Signal_Std_RxFrames.dMinimum = 0;
            Signal_Std_RxFrames.dOffset = 0;
            Signal_Std_RxFrames.dFactor = 1;
            Signal_Std_RxFrames.DataType = VariableType.ULONG;
            Signal_Std_RxFrames.iFormat = 1;
            myMessage.SIGNALOBJLIST.Add(Signal_Std_RxFrames);

            CSignalObject Signal_TotalStd_RxFrames = new CSignalObject();
            Signal_TotalStd_RxFrames = new CSignalObject();
            Signal_TotalStd_RxFrames.SignalName = "Std Data Total Frames";
            Signal_TotalStd_RxFrames.strUnit = "";
            Signal_TotalStd_RxFrames.iStartBit = 32;
            Signal_TotalStd_RxFrames.iLength = 32;
            Signal_TotalStd_RxFrames.dMaximum = 1000000;
            Signal_TotalStd_RxFrames.dMinimum = 0;
            Signal_TotalStd_RxFrames.dOffset = 0;
            Signal_TotalStd_RxFrames.dFactor = 1;
            Signal_TotalStd_RxFrames.DataType = VariableType.ULONG;
            Signal_TotalStd_RxFrames.iFormat = 1;

            myMessage.SIGNALOBJLIST.Add(Signal_TotalStd_RxFrames);

            // CAN ID PROPERTY
            myMessage.ICANID_32bit = 0xFFFFFFFD;

            // add this messge to hashtable
            StatisticList.messsagaHashList.Add(myMessage.ICANID_32bit, myMessage);

            //EXT FRAMES
            myMessage = new CCanMessageObject();
            myMessage.BusType = "Statistic";
            myMessage.STRMESSAGE = "Ext";

            CSignalObject Signal_Ext_RxFrames = new CSignalObject();
            Signal_Ext_RxFrames = new CSignalObject();
            Signal_Ext_RxFrames.SignalName = "Ext data";
            Signal_Ext_RxFrames.strUnit = "fr/s";
            Signal_Ext_RxFrames.iStartBit = 0;
            Signal_Ext_RxFrames.iLength = 32;
            Signal_Ext_RxFrames.dMaximum = 1000000;
            Signal_Ext_RxFrames.dMinimum = 0;
            Signal_Ext_RxFrames.dOffset = 0;
            Signal_Ext_RxFrames.dFactor = 1;
            Signal_Ext_RxFrames.DataType = VariableType.ULONG;
            Signal_Ext_RxFrames.iFormat = 1;

            myMessage.SIGNALOBJLIST.Add(Signal_Ext_RxFrames);

            CSignalObject Signal_TotalExt_RxFrames = new CSignalObject();
            Signal_TotalExt_RxFrames = new CSignalObject();
            Signal_TotalExt_RxFrames.SignalName = "Ext Data Total Frames";
            Signal_TotalExt_RxFrames.strUnit = "";
            Signal_TotalExt_RxFrames.iStartBit = 32;
            Signal_TotalExt_RxFrames.iLength = 32;
            Signal_TotalExt_RxFrames.dMaximum = 1000000;
            Signal_TotalExt_RxFrames.dMinimum = 0;
            Signal_TotalExt_RxFrames.dOffset = 0;
            Signal_TotalExt_RxFrames.dFactor = 1;
            Signal_TotalExt_RxFrames.DataType = VariableType.ULONG;
            Signal_TotalExt_RxFrames.iFormat = 1;

            myMessage.SIGNALOBJLIST.Add(Signal_TotalExt_RxFrames);

            // CAN ID PROPERTY
            myMessage.ICANID_32bit = 0xFFFFFFFE;

            // add this messge to hashtable
            StatisticList.messsagaHashList.Add(myMessage.ICANID_32bit, myMessage);

            //ERROR FRAMES
            myMessage = new CCanMessageObject();
            // Unlike Std and Ext, the per-second rate here is the second signal at bit 32, and the
            // unitless count is the first at bit 0.
            myMessage.BusType = "Statistic";
            myMessage.STRMESSAGE = "Error";

            CSignalObject Signal_ERR_RxFrames = new CSignalObject();
            Signal_ERR_RxFrames = new CSignalObject();
            Signal_ERR_RxFrames.SignalName = "Error Messages";
            Signal_ERR_RxFrames.strUnit = "";
            Signal_ERR_RxFrames.iStartBit = 0;
            Signal_ERR_RxFrames.iLength = 32;
            Signal_ERR_RxFrames.dMaximum = 1000000;
            Signal_ERR_RxFrames.dMinimum = 0;
            Signal_ERR_RxFrames.dOffset = 0;
            Signal_ERR_RxFrames.dFactor = 1;
            Signal_ERR_RxFrames.DataType = VariableType.ULONG;
            Signal_ERR_RxFrames.iFormat = 1;

            myMessage.SIGNALOBJLIST.Add(Signal_ERR_RxFrames);

            CSignalObject Signal_TotalERR_RxFrames = new CSignalObject();
            Signal_TotalERR_RxFrames = new CSignalObject();
            Signal_TotalERR_RxFrames.SignalName = "Error Frames";
            Signal_TotalERR_RxFrames.strUnit = "fr/s";
            Signal_TotalERR_RxFrames.iStartBit = 32;
            Signal_TotalERR_RxFrames.iLength = 32;
            Signal_TotalERR_RxFrames.dMaximum = 10000;
            Signal_TotalERR_RxFrames.dMinimum = 0;
            Signal_TotalERR_RxFrames.dOffset = 0;
            Signal_TotalERR_RxFrames.dFactor = 1;
            Signal_TotalERR_RxFrames.DataType = VariableType.ULONG;
            Signal_TotalERR_RxFrames.iFormat = 1;

            myMessage.SIGNALOBJLIST.Add(Signal_TotalERR_RxFrames);

            // CAN ID PROPERTY
            myMessage.ICANID_32bit = 0xFFFFFFFF;

            // add this messge to hashtable
            StatisticList.messsagaHashList.Add(myMessage.ICANID_32bit, myMessage);
        }

        /// <summary>
        /// Matches channels like the lookups (equal or -1) but uses the untranslated identifier as
        /// the hashtable key.
        /// </summary>
        public bool Contains(uint canId_32bit, int channelNumber)
        {
            lock (syncRoot)
            {
                foreach (Database db in _databaseLists)
                {
                    // statistic info have channel == -1
                    if ((channelNumber == db.SoftwareChannel) || (db.SoftwareChannel == -1))
                    {
                        if (db.messsagaHashList.ContainsKey(canId_32bit))
                            return true;
                    }
                }

                return false;
            }
        }

        /// <summary>
        /// Same search order and ID translation as GetMessageFromMessageList, but returns the
        /// owning database's name, or null when no database holds the ID.
        /// </summary>
        public string GetDatabaseName(uint CanId, int Channel)
        {
            lock (syncRoot)
            {
                foreach (Database db in _databaseLists)
                {
                    // statistic info have channel == -1
                    if ((Channel == db.SoftwareChannel) || (db.SoftwareChannel == -1))
                    {
                        if (db.messsagaHashList.ContainsKey(db.CanFrameProtocolLayer.CanId_32_PrimaryDBCTranslation(CanId)))
                            return db.DatabaseName;
                        else if (db.messsagaHashList.ContainsKey(db.CanFrameProtocolLayer.CanId_32_SecondaryDBCTranslation(CanId)))
                            return db.DatabaseName;
                    }
                }

                return null;
            }
        }

        /// <summary>
        /// Stores the array itself and rebuilds the statistics databases at the front of the list.
        /// Loaded file databases stay in place behind them.
        /// </summary>
        public void SetAvailableChannels(string[] availableChannels)
        {
            lock (syncRoot)
            {
                _availableChannels = availableChannels;
                SetInternalMessagesDataBase(availableChannels);
            }
        }

        /// <summary>
        /// Empties both lists, statistics databases included, but keeps the stored channels. The
        /// statistics databases return on the next SetAvailableChannels or LoadDatabases.
        /// </summary>
        public void Clear()
        {
            lock (syncRoot)
            {
                _databaseLists.Clear();
                _databaseObjList.Clear();
            }
        }

        public int DataBaseListGetCount()
        {
            lock (syncRoot)
            {
                return _databaseLists.Count;
            }
        }

        /// <summary>
        /// Indices count the statistics databases first. An index outside 0 to Count - 1 throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        public Database DataBaseGetItem(int index)
        {
            lock (syncRoot)
            {
                return _databaseLists[index];
            }
        }

        /// <summary>
        /// Returns the live list, not a copy. The lock covers only reading the field, so later
        /// changes or enumeration by callers are not guarded by syncRoot.
        /// </summary>
        public List<DatabaseGridObj> GetDatabaseGridObjList()
        {
            lock (syncRoot)
            {
                return _databaseObjList;
            }
        }

        /// <summary>
        /// Returns the same array given to SetAvailableChannels, or null if that was never called.
        /// </summary>
        public string[] GetAvailableChannels()
        {
            lock (syncRoot)
            {
                return _availableChannels;
            }
        }

        /// <summary>
        /// Static and shared by Instance and every locked method, so singleton creation and all
        /// guarded list access are serialised together.
        /// </summary>
        private static object syncRoot = new object();
    }
}
