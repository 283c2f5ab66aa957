/*
 * Holds the settings for one signal entry and moves them to and from XML. ProcessLoadElements
 * reads the children of a "signalsInUse" element into the fields. ProcessSaveElements appends one
 * child element per field to an element the caller supplies. isSameAs compares the two instances
 * field by field. A saved entry loads back only if the caller names the target element
 * "signalsInUse" and the element names in save and load stay matched pairwise. A new field
 * therefore has to be added in all three methods.
 */
using System;
using System.Xml;


namespace ConfXMLFileDef
{
    public class signals_in_use
    {
        private String _canid_32bit;
        private String _signalShortName;
        private String _DatabaseAssignedToChannel;
        private String _displayType;
        private String signalName;
        private String _messageName;
        private String multiuniqueid;
        private String databasename;
        private int graphcolora;
        private int graphcolorb;
        private int graphcolorg;
        private int graphcolorr;
        private String fullname;
        private int ringbuffersize;
        private bool dataCursorEnabled;
        /// <summary>
        /// This is the only field with a non-default initial value. Other bools start false, ints 0
        /// and strings null. A loaded element that lacks m_yAxisVisible therefore leaves the Y axis
        /// visible, while a missing m_dataCursorEnabled leaves the cursor off.
        /// </summary>
        private bool yAxisVisible = true;
        private int _timeToLive;
        private string multistrsignalname;

        /// <summary>
        /// Fields are filled by ProcessLoadElements. If the element is not named "signalsInUse",
        /// its false result is discarded and the object keeps its defaults, so a wrong element
        /// gives a default object rather than an error.
        /// </summary>
        public signals_in_use(XmlElement myXmlElement)
        {
            ProcessLoadElements(myXmlElement);
        }
        public signals_in_use()
        {

        }
        ~signals_in_use()
        {

        }//Destructor

        public virtual void Dispose()
        {

        }//Dispose

        #region accessor methods
        public String CanId_32bit
        {
            get { return _canid_32bit; }
            set { _canid_32bit = value; }
        }//canId_32bit
        public String DatabaseAssignedToChannel
        {
            get { return _DatabaseAssignedToChannel; }
            set { _DatabaseAssignedToChannel = value; }
        }//DatabaseAssignedToChannel
        public String DisplayType
        {
            get { return _displayType; }
            set { _displayType = value; }
        }//DisplayType
        public String SignalShortName
        {
            get { return _signalShortName; }
            set { _signalShortName = value; }
        }//SignalShortName
        public String SignalName
        {
            get { return signalName; }
            set { signalName = value; }
        }//SignalName
        public String MessageName
        {
            get { return _messageName; }
            set { _messageName = value; }
        }//MessageName

        public String DataBaseName
        {
            get { return databasename; }
            set { databasename = value; }
        }//DataBaseName
        public int GraphColorA
        {
            get { return graphcolora; }
            set { graphcolora = value; }
        }
        public int GraphColorB
        {
            get { return graphcolorb; }
            set { graphcolorb = value; }
        }
        public int GraphColorG
        {
            get { return graphcolorg; }
            set { graphcolorg = value; }
        }
        public int GraphColorR
        {
            get { return graphcolorr; }
            set { graphcolorr = value; }
        }

        public String fullName
        {
            get { return fullname; }
            set { fullname = value; }
        }// fullname
        public int RingBufferSize
        {
            get { return ringbuffersize; }
            set { ringbuffersize = value; }
        }
        public bool DataCursorEnabled
        {
            get { return dataCursorEnabled; }
            set
            {
                dataCursorEnabled = value;
            }
        }

        public bool YAxisVisible
        {
            get { return yAxisVisible; }
            set
            {
                yAxisVisible = value;
            }
        }

        public int TimeToLive {
            get { 
                return _timeToLive; }
            set { _timeToLive = value; }
        }

        public String MultiUniqueid
        {
            get { return multiuniqueid; }
            set { multiuniqueid = value; }
        }//MultiUniqueid

        public string MultiSTRsignalName
        {
            get
            {
                return multistrsignalname;
            }

            set
            {
                multistrsignalname = value;
            }
        }

        #endregion

        /// <summary>
        /// Appends eighteen children in a fixed order to myXmlElement and does not create a wrapper
        /// element. To be readable by ProcessLoadElements, myXmlElement must be named
        /// "signalsInUse". The doc argument has to be the document that owns myXmlElement, because
        /// AppendChild rejects nodes created by another document. The method returns true whenever
        /// it finishes, so callers learn of failure only through an exception.
        /// </summary>
        public bool ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            // Several XML names differ from the property names: CanId_32bit is stored as
            // m_signalID, and others carry an "m_" or "_" prefix. The names here must equal the
            // strings tested in ProcessLoadElements, or the value is silently dropped on load.
            XmlElement audioSaveElement0 = doc.CreateElement("m_signalID");
            audioSaveElement0.InnerText = CanId_32bit;
            myXmlElement.AppendChild(audioSaveElement0);

            XmlElement audioSaveElement1 = doc.CreateElement("m_signalShortName");
            audioSaveElement1.InnerText = SignalShortName;
            myXmlElement.AppendChild(audioSaveElement1);

            XmlElement audioSaveElement2 = doc.CreateElement("_DatabaseAssignedToChannel");
            audioSaveElement2.InnerText = DatabaseAssignedToChannel;
            myXmlElement.AppendChild(audioSaveElement2);

            XmlElement audioSaveElement3 = doc.CreateElement("m_displayType");
            audioSaveElement3.InnerText = DisplayType;
            myXmlElement.AppendChild(audioSaveElement3);

            XmlElement audioSaveElement4 = doc.CreateElement("signalName");
            audioSaveElement4.InnerText = signalName;
            myXmlElement.AppendChild(audioSaveElement4);

            XmlElement audioSaveElement5 = doc.CreateElement("_messageName");
            audioSaveElement5.InnerText = _messageName;
            myXmlElement.AppendChild(audioSaveElement5);

            XmlElement audioSaveElement6 = doc.CreateElement("multiuniqueid");
            audioSaveElement6.InnerText = MultiUniqueid;
            myXmlElement.AppendChild(audioSaveElement6);

            XmlElement audioSaveElement7 = doc.CreateElement("m_databasename");
            audioSaveElement7.InnerText = DataBaseName;
            myXmlElement.AppendChild(audioSaveElement7);

            XmlElement audioSaveElement8 = doc.CreateElement("m_graphcolora");
            // The colour channels are written as plain decimal text, for example 255 becomes
            // "255". Convert.ToInt32 parses that text back on load. No range is enforced in either
            // direction, so values outside 0 to 255 pass through unchanged.
            audioSaveElement8.InnerText = GraphColorA.ToString();
            myXmlElement.AppendChild(audioSaveElement8);

            XmlElement audioSaveElement9 = doc.CreateElement("m_graphcolorb");
            audioSaveElement9.InnerText = GraphColorB.ToString();
            myXmlElement.AppendChild(audioSaveElement9);

            XmlElement audioSaveElement10 = doc.CreateElement("m_graphcolorg");
            audioSaveElement10.InnerText = GraphColorG.ToString();
            myXmlElement.AppendChild(audioSaveElement10);

            XmlElement audioSaveElement11 = doc.CreateElement("m_graphcolorr");
            audioSaveElement11.InnerText = GraphColorR.ToString();
            myXmlElement.AppendChild(audioSaveElement11);

            XmlElement audioSaveElement12 = doc.CreateElement("m_fullname");
            audioSaveElement12.InnerText = fullName;
            myXmlElement.AppendChild(audioSaveElement12);

            XmlElement audioSaveElement13 = doc.CreateElement("m_ringbuffersize");
            // RingBufferSize and TimeToLive are saved in the same decimal-text form as the
            // colours. An empty or non-numeric value in a hand-edited file makes the matching load
            // step throw.
            audioSaveElement13.InnerText = RingBufferSize.ToString();
            myXmlElement.AppendChild(audioSaveElement13);

            XmlElement audioSaveElement14 = doc.CreateElement("m_dataCursorEnabled");
            // Lowercase literals are written here. ProcessLoadElements lowercases the text before
            // comparing it to "true", so a file holding "True" also loads as true.
            if (dataCursorEnabled)
            { audioSaveElement14.InnerText = "true"; }
            else
            { audioSaveElement14.InnerText = "false"; }
            myXmlElement.AppendChild(audioSaveElement14);

            XmlElement audioSaveElement14b = doc.CreateElement("m_yAxisVisible");
            if (yAxisVisible)
            { audioSaveElement14b.InnerText = "true"; }
            else
            { audioSaveElement14b.InnerText = "false"; }
            myXmlElement.AppendChild(audioSaveElement14b);

            XmlElement audioSaveElement15 = doc.CreateElement("_timeToLive");
            audioSaveElement15.InnerText = TimeToLive.ToString();
            myXmlElement.AppendChild(audioSaveElement15);


            XmlElement audioSaveElement16 = doc.CreateElement("multistrsignalname");
            // An empty value here marks a non-multiplexed signal, as noted at the matching load
            // branch.
            audioSaveElement16.InnerText = multistrsignalname;
            myXmlElement.AppendChild(audioSaveElement16);

            return true;
        }

        /// <summary>
        /// Fields change only when the element is named "signalsInUse". The method then returns
        /// true even if none of the children matched a known name. Unknown child names are ignored.
        /// Fields with no matching child keep their current values, so loading into an existing
        /// object merges rather than replaces. If a name appears twice, the later child wins.
        /// </summary>
        public bool ProcessLoadElements(XmlElement myXmlElement)
        {
            if (myXmlElement.Name == "signalsInUse")
            {
                // The foreach casts every child node to XmlElement. All children of the element
                // must therefore be elements, since a comment or text node would raise
                // InvalidCastException partway through the load.
                foreach (XmlElement singleLoadElement in myXmlElement.ChildNodes)
                {
                    if (singleLoadElement.Name == "m_signalID")
                    {
                        // The text is copied as is, with no trimming. If the file was loaded with
                        // whitespace preserved around the values, that whitespace ends up in the
                        // property too.
                        this.CanId_32bit = singleLoadElement.InnerText;
                    }//CanId_32bit
                    else if (singleLoadElement.Name == "m_signalShortName")
                    {
                        this.SignalShortName = singleLoadElement.InnerText;
                    }//SignalShortName
                    else if (singleLoadElement.Name == "_DatabaseAssignedToChannel")
                    {
                        this.DatabaseAssignedToChannel = singleLoadElement.InnerText;
                    }//DatabaseAssignedToChannel
                    else if (singleLoadElement.Name == "m_displayType")
                    {
                        this.DisplayType = singleLoadElement.InnerText;
                    }//DisplayType
                    else if (singleLoadElement.Name == "signalName")
                    {
                        this.SignalName = singleLoadElement.InnerText;
                    }//SignalName
                    else if (singleLoadElement.Name == "_messageName")
                    {
                        this.MessageName = singleLoadElement.InnerText;
                    }//MessageName
                    else if (singleLoadElement.Name == "multiuniqueid")
                    {
                        this.MultiUniqueid = singleLoadElement.InnerText;
                    }//multiuniqueid
                    else if (singleLoadElement.Name == "m_databasename")
                    {
                        this.DataBaseName = singleLoadElement.InnerText;
                    }
                    else if (singleLoadElement.Name == "m_graphcolora")
                    {
                        // Convert.ToInt32 throws FormatException on empty or non-numeric text, for
                        // example "" or "red". It throws OverflowException above Int32.MaxValue.
                        // Fields handled before the failing child keep their newly loaded values,
                        // so a failed load can leave the object half updated.
                        this.GraphColorA = Convert.ToInt32(singleLoadElement.InnerText);
                    }
                    else if (singleLoadElement.Name == "m_graphcolorb")
                    {
                        this.GraphColorB = Convert.ToInt32(singleLoadElement.InnerText);
                    }
                    else if (singleLoadElement.Name == "m_graphcolorg")
                    {
                        this.GraphColorG = Convert.ToInt32(singleLoadElement.InnerText);
                    }
                    else if (singleLoadElement.Name == "m_graphcolorr")
                    {
                        this.GraphColorR = Convert.ToInt32(singleLoadElement.InnerText);
                    }
                    else if (singleLoadElement.Name == "m_fullname")
                    {
                        this.fullName = singleLoadElement.InnerText;
                    }//fullname
                    else if (singleLoadElement.Name == "m_ringbuffersize")
                    {
                        this.RingBufferSize = Convert.ToInt32(singleLoadElement.InnerText);
                    }
                    else if (singleLoadElement.Name == "m_dataCursorEnabled")
                    {
                        // The comparison is case-insensitive, but every other value counts as
                        // false. "TRUE" gives true, while "1", "yes" or an empty element give
                        // false.
                        if (singleLoadElement.InnerText.ToLower() == "true")
                        { this.dataCursorEnabled = true; }
                        else
                        { this.dataCursorEnabled = false; }
                    }
                    else if (singleLoadElement.Name == "m_yAxisVisible")
                    {
                        // The same rule applies here. An m_yAxisVisible child with any text other
                        // than "true" overrides the default of true and hides the axis.
                        if (singleLoadElement.InnerText.ToLower() == "true")
                        { this.yAxisVisible = true; }
                        else
                        { this.yAxisVisible = false; }
                    }
                    else if (singleLoadElement.Name == "_timeToLive")
                    {
                        this.TimeToLive = Convert.ToInt32(singleLoadElement.InnerText);
                    }
                    else if (singleLoadElement.Name == "multistrsignalname")
                    {
                        // This branch writes the backing field directly. The property setter does
                        // nothing extra, so the effect is the same as assigning
                        // MultiSTRsignalName.
                        this.multistrsignalname = singleLoadElement.InnerText;
                    }//for multiplexers, to have a string signal name available. 
                    //Leave blank for non-multiplexers.
                }

                return true;
            }
            else
            { return false; }
        }
        /// <summary>
        /// Value equality across all eighteen fields, the same set that ProcessSaveElements writes.
        /// The method returns false at the first field that differs. Strings are compared by
        /// content through the string != operator, so null equals null but null does not equal "".
        /// Passing null for other throws NullReferenceException at the first comparison.
        /// </summary>
        public bool isSameAs(signals_in_use other)
        {
            if (this._canid_32bit != other._canid_32bit)
            { return false; }
            if (this._signalShortName != other._signalShortName)
            { return false; }
            if (this._DatabaseAssignedToChannel != other._DatabaseAssignedToChannel)
            { return false; }
            if (this._displayType != other._displayType)
            { return false; }
            if (this.signalName != other.signalName)
            { return false; }
            if (this._messageName != other._messageName)
            { return false; }
            if (this.multiuniqueid != other.multiuniqueid)
            { return false; }
            if (this.databasename != other.databasename)
            { return false; }
            if (this.graphcolora != other.graphcolora)
            { return false; }
            if (this.graphcolorb != other.graphcolorb)
            { return false; }
            if (this.graphcolorg != other.graphcolorg)
            { return false; }
            if (this.graphcolorr != other.graphcolorr)
            { return false; }
            if (this.fullname != other.fullname)
            { return false; }
            if (this.ringbuffersize != other.ringbuffersize)
            { return false; }
            // Both flags are compared even though yAxisVisible and dataCursorEnabled start with
            // different defaults. Two fresh instances still compare equal, but an instance loaded
            // from XML that lacked m_yAxisVisible keeps true and differs from one loaded with
            // "false".
            if (this.dataCursorEnabled != other.dataCursorEnabled)
            { return false; }
            if (this.yAxisVisible != other.yAxisVisible)
            { return false; }
            if (this._timeToLive != other._timeToLive)
            { return false; }
            // When adding a field to the class, add its comparison here as well. Without it, two
            // objects that differ only in that field would be reported as the same.
            if (this.multistrsignalname != other.multistrsignalname)
            { return false; }
            return true;
        }
    }//signals_in_use
}//namespace
