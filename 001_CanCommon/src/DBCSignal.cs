namespace CanCommon
{
    using System.Drawing;
    using CANLib;
    using DBCReader;

    /// <summary>
    /// A database signal as a view holds it: the signal's definition, the database, channel and
    /// message it belongs to, and how the view shows it. Two objects are equal only when they are
    /// the same instance.
    /// </summary>
    public class DBCSignal : CSignalObject
    {
        public DBCSignal()
        {
        }

        /// <summary>
        /// A copy that can be edited without changing the original.
        /// </summary>
        public DBCSignal(DBCSignal org)
            : base(org)
        {
            SignalUniqueIdentifier = org.SignalUniqueIdentifier;
            SignalShortName = org.SignalShortName;
            SignalFullName = org.SignalFullName;
            MessageName = org.MessageName;
            DatabaseName = org.DatabaseName;
            SoftwareChannel = org.SoftwareChannel;
            MessageCanIdentifier = org.MessageCanIdentifier;
            SignalColor = org.SignalColor;
            VisibleInSingleGraphView = org.VisibleInSingleGraphView;
            VisibleInMultiGraphView = org.VisibleInMultiGraphView;
            YAxisEnabledSingleGraphView = org.YAxisEnabledSingleGraphView;
            YAxisDragZoomEnabled = org.YAxisDragZoomEnabled;
            YAxisMinimumValue = org.YAxisMinimumValue;
            YAxisMaximumValue = org.YAxisMaximumValue;
            CurrentValue = org.CurrentValue;
            CurrentMinimumValue = org.CurrentMinimumValue;
            CurrentMaximumValue = org.CurrentMaximumValue;
            DataValidityTime = org.DataValidityTime;
            ValueFormat = org.ValueFormat;
            RingBufferSize = org.RingBufferSize;
        }

        /// <summary>
        /// The signal of message in the database databaseName bound to softwareChannel. A signal
        /// the database no longer holds (null) gives an empty definition under the names and
        /// identifier the project saved for it, so its key stays its own.
        /// </summary>
        public DBCSignal(string databaseName, int softwareChannel, CCanMessageObject message, CSignalObject signal, ConfXMLFileDef.ConfiguredSignalXml saved = null)
            : base(signal ?? new CSignalObject { SignalName = saved.SignalName })
        {
            DatabaseName = databaseName;
            SoftwareChannel = softwareChannel;
            MessageName = signal != null ? message.STRMESSAGE : saved.MessageName;
            MessageCanIdentifier = signal != null ? message.ICANID_32bit : saved.MessageCanIdentifier;
            SignalShortName = SignalName;
            SignalFullName = MessageName + "." + SignalName;
            YAxisMinimumValue = dMinimum;
            YAxisMaximumValue = dMaximum;
            SignalUniqueIdentifier = GetUniqueKey(softwareChannel, databaseName, MessageName, SignalName, isMultiplexed, MultiplexorValue);
        }

        /// <summary>
        /// The key that tells signals apart across channels, databases, messages and multiplexer
        /// values, e.g. "1:Engine:EngineData:Speed" or "1:Engine:Mux:Temp:M3".
        /// </summary>
        public static string GetUniqueKey(int softwareChannel, string databaseName, string messageName, string signalName, bool isMultiplexed, uint multiplexorValue)
        {
            string key = softwareChannel + ":" + databaseName + ":" + messageName + ":" + signalName;
            return isMultiplexed ? key + ":M" + multiplexorValue : key;
        }

        public string SignalUniqueIdentifier { get; set; }
        public string SignalShortName { get; set; }
        public string SignalFullName { get; set; }
        public string MessageName { get; set; }
        public string DatabaseName { get; set; }
        public int SoftwareChannel { get; set; }
        public uint MessageCanIdentifier { get; set; }

        public Color SignalColor { get; set; } = Color.Black;
        public bool VisibleInSingleGraphView { get; set; } = true;
        public bool VisibleInMultiGraphView { get; set; } = true;
        public bool YAxisEnabledSingleGraphView { get; set; } = true;
        public bool YAxisDragZoomEnabled { get; set; } = true;
        public double YAxisMinimumValue { get; set; }
        public double YAxisMaximumValue { get; set; }

        /// <summary>
        /// Last, smallest and largest value the graph holds for this signal.
        /// </summary>
        public double CurrentValue { get; set; }
        public double CurrentMinimumValue { get; set; }
        public double CurrentMaximumValue { get; set; }

        /// <summary>
        /// How long a received value stays shown in the data view, in milliseconds.
        /// </summary>
        public int DataValidityTime { get; set; } = 1000;
        public ValueFormats ValueFormat { get; set; } = ValueFormats.Physical;

        /// <summary>
        /// How many points the graph keeps for this signal; the oldest go first.
        /// </summary>
        public int RingBufferSize { get; set; } = 500000;
    }
}
