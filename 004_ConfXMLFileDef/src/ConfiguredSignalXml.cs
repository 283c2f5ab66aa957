/*
 * Holds one configured signal's identity, graph appearance and data validity time, and converts it
 * to and from child elements of a signalsInUse XML element. The XmlElement constructor reads
 * children by name, and ProcessSaveElements writes them back through AppendChildXmlElement. The
 * element names on both sides must match for a value to survive a save and reload. Which elements
 * are written depends on the tab type passed to the save, so a signal saved for one tab comes back
 * with defaults for the other tab's fields. isSameAs compares every property, including ones the
 * chosen tab does not save.
 */
using System;
using System.Xml;

namespace ConfXMLFileDef
{

    public class ConfiguredSignalXml
    {
        #region public auto properties
        public string SignalName { get; set; }

        public string SignalFullName { get; set; }

        public string SignalShortName { get; set; }

        public string MessageName { get; set; }

        public string DatabaseName { get; set; }

        public int DatabaseAssignedChannel { get; set; }

        public UInt32 MessageCanIdentifier { get; set; }

        /// <summary>
        /// Defaults of true here and below apply whenever the loaded element lacks the matching
        /// child, as with any signal saved for the Data tab.
        /// </summary>
        public bool VisibleInSingleGraphView { get; set; } = true;

        public bool VisibleInMultipleGraphView { get; set; } = true;

        /// <summary>
        /// Colour channels are bytes, so their saved text must be 0 to 255 on load; for example
        /// "256" makes Byte.Parse throw an OverflowException and the constructor fails.
        /// </summary>
        public Byte SignalColorA { get; set; }

        public Byte SignalColorR { get; set; }

        public Byte SignalColorG { get; set; }

        public Byte SignalColorB { get; set; }

        /// <summary>
        /// Axis limits default to 0 and are written and parsed with the current culture's number
        /// format, so a file reads back correctly only under a culture with the same decimal
        /// separator.
        /// </summary>
        public double YAxisMinimumValue { get; set; }

        public double YAxisMaximumValue { get; set; }

        public bool YAxisEnabledSingleGraphView { get; set; } = true;

        public bool YAxisDragZoomEnabled { get; set; } = true;

        /// <summary>
        /// The default used when no value has been set. Saved and loaded for the Data tab only,
        /// so a loaded Graph tab signal keeps 1000.
        /// </summary>
        public int DataValidityTime { get; set; } = 1000;
        #endregion

        #region public constructors
        /// <summary>
        /// default constructor
        /// </summary>
        public ConfiguredSignalXml() { }

        /// <summary>
        /// Loads the signal settings from a signalsInUse element
        /// </summary>
        /// <param name="xmlElement"></param>
        public ConfiguredSignalXml(XmlElement xmlElement)
        {
            // An element with any other name leaves every property at its default and the object
            // is still constructed, so callers cannot tell a skipped element from an empty one.
            if (xmlElement.Name != "signalsInUse") return;

            // Children are matched by exact, case-sensitive name; unknown names are ignored and a
            // repeated name overwrites the earlier value, so the last one wins.
            foreach (XmlElement childElement in xmlElement.ChildNodes)
            {
                if (childElement.Name == "signalName")
                    SignalName = childElement.InnerText;

                if (childElement.Name == "m_fullname")
                    SignalFullName = childElement.InnerText;

                if (childElement.Name == "m_signalShortName")
                    SignalShortName = childElement.InnerText;

                if (childElement.Name == "_messageName")
                    MessageName = childElement.InnerText;

                if (childElement.Name == "m_databasename")
                    DatabaseName = childElement.InnerText;

                // Numeric and boolean children use Parse, so empty or malformed text throws and
                // aborts construction rather than falling back to a default.
                if (childElement.Name == "_DatabaseAssignedToChannel")
                    DatabaseAssignedChannel = int.Parse(childElement.InnerText);

                if (childElement.Name == "m_signalID")
                    MessageCanIdentifier = UInt32.Parse(childElement.InnerText);

                if (childElement.Name == "m_graphcolora")
                    SignalColorA = Byte.Parse(childElement.InnerText);

                if (childElement.Name == "m_graphcolorb")
                    SignalColorB = Byte.Parse(childElement.InnerText);

                if (childElement.Name == "m_graphcolorg")
                    SignalColorG = Byte.Parse(childElement.InnerText);

                if (childElement.Name == "m_graphcolorr")
                    SignalColorR = Byte.Parse(childElement.InnerText);

                // bool.Parse accepts true or false in any letter case, matching the lowercase
                // words the save writes; text such as 1 throws.
                if (childElement.Name == "VisibleInSingleGraphView")
                    VisibleInSingleGraphView = bool.Parse(childElement.InnerText);

                if (childElement.Name == "VisibleInMultipleGraphView")
                    VisibleInMultipleGraphView = bool.Parse(childElement.InnerText);

                if (childElement.Name == "YAxisMinimumValue")
                    YAxisMinimumValue = double.Parse(childElement.InnerText);

                if (childElement.Name == "YAxisMaximumValue")
                    YAxisMaximumValue = double.Parse(childElement.InnerText);

                // The stored name m_yAxisVisible maps to YAxisEnabledSingleGraphView; changing
                // either side alone breaks the round trip.
                if (childElement.Name == "m_yAxisVisible")
                    YAxisEnabledSingleGraphView = bool.Parse(childElement.InnerText);

                if (childElement.Name == "YAxisDragZoomEnabled")
                    YAxisDragZoomEnabled = bool.Parse(childElement.InnerText);

                if (childElement.Name == "_timeToLive")
                    DataValidityTime = int.Parse(childElement.InnerText);

            }//.. foreach
        }
        #endregion

        /// <summary>
        /// Serialize ConfiguredSignalXml to xmlElement
        /// </summary>
        /// <param name="xmlElement"></param>
        /// <param name="xmlDocument"></param>
        /// <param name="tabType">string, Graph or Data</param>
        public bool ProcessSaveElements(XmlElement xmlElement, XmlDocument xmlDocument, string tabType)
        {
            // These seven identity elements are written for every tab type, so any saved signal
            // reloads with its names, message, database, channel and identifier.
            AppendChildXmlElement(xmlElement, xmlDocument, "signalName", SignalName);
            AppendChildXmlElement(xmlElement, xmlDocument, "m_fullname", SignalFullName);
            AppendChildXmlElement(xmlElement, xmlDocument, "m_signalShortName", SignalShortName);
            AppendChildXmlElement(xmlElement, xmlDocument, "_messageName", MessageName);
            AppendChildXmlElement(xmlElement, xmlDocument, "m_databasename", DatabaseName);
            AppendChildXmlElement(xmlElement, xmlDocument, "_DatabaseAssignedToChannel", DatabaseAssignedChannel.ToString());
            AppendChildXmlElement(xmlElement, xmlDocument, "m_signalID", MessageCanIdentifier.ToString());

            // only for Graph tab
            if (tabType == "Graph")
            {
                // Reached only when tabType is exactly "Graph"; colours are written in A, B, G, R
                // order, which does not matter on load since children are matched by name.
                AppendChildXmlElement(xmlElement, xmlDocument, "m_graphcolora", SignalColorA.ToString());
                AppendChildXmlElement(xmlElement, xmlDocument, "m_graphcolorb", SignalColorB.ToString());
                AppendChildXmlElement(xmlElement, xmlDocument, "m_graphcolorg", SignalColorG.ToString());
                AppendChildXmlElement(xmlElement, xmlDocument, "m_graphcolorr", SignalColorR.ToString());
                // Booleans are written as lowercase words so bool.Parse in the constructor reads
                // them back.
                AppendChildXmlElement(xmlElement, xmlDocument, "VisibleInSingleGraphView", (VisibleInSingleGraphView) ? "true" : "false");
                AppendChildXmlElement(xmlElement, xmlDocument, "VisibleInMultipleGraphView", (VisibleInMultipleGraphView) ? "true" : "false");

                AppendChildXmlElement(xmlElement, xmlDocument, "YAxisMinimumValue", this.YAxisMinimumValue.ToString());
                AppendChildXmlElement(xmlElement, xmlDocument, "YAxisMaximumValue", this.YAxisMaximumValue.ToString());
                AppendChildXmlElement(xmlElement, xmlDocument, "m_yAxisVisible", (YAxisEnabledSingleGraphView) ? "true" : "false");
                AppendChildXmlElement(xmlElement, xmlDocument, "YAxisDragZoomEnabled", (YAxisDragZoomEnabled) ? "true" : "false");
            }
            else if (tabType == "Data")
            {
                // attribute name _timeToLive used for "data validity time" 
                AppendChildXmlElement(xmlElement, xmlDocument, "_timeToLive", this.DataValidityTime.ToString());
            }
            // Always returns true; a tabType other than "Graph" or "Data", including a different
            // letter case, has saved only the identity elements.
            return true;
        }

        /// <summary>
        /// AppendChildXmlElement()
        /// </summary>
        /// <param name="parentXmlElement"></param>
        /// <param name="xmlDocument"></param>
        /// <param name="name"></param>
        /// <param name="innerText"></param>
        private void AppendChildXmlElement(XmlElement parentXmlElement, XmlDocument xmlDocument, String name, String innerText)
        {
            // The child is created from the given document so it can be appended to the parent;
            // the InnerText setter escapes any markup characters in the value.
            XmlElement keyXmlElement = xmlDocument.CreateElement(name);
            keyXmlElement.InnerText = innerText;
            parentXmlElement.AppendChild(keyXmlElement);
        }

        /// <summary>
        /// isSameAs
        /// </summary>
        /// <param name="other"></param>
        /// <returns></returns>
        public bool isSameAs(ConfiguredSignalXml other)
        {
            // Compares every property one by one and stops at the first difference; other must not
            // be null, since its properties are read directly.
            if (this.SignalName != other.SignalName) return false;
            if (this.SignalFullName != other.SignalFullName) return false;
            if (this.SignalShortName != other.SignalShortName) return false;
            if (this.MessageName != other.MessageName) return false;
            if (this.DatabaseName != other.DatabaseName) return false;
            if (this.DatabaseAssignedChannel != other.DatabaseAssignedChannel) return false;
            if (this.MessageCanIdentifier != other.MessageCanIdentifier) return false;
            if (this.SignalColorA != other.SignalColorA) return false;
            if (this.SignalColorR != other.SignalColorR) return false;
            if (this.SignalColorG != other.SignalColorG) return false;
            if (this.SignalColorB != other.SignalColorB) return false;
            if (this.VisibleInSingleGraphView != other.VisibleInSingleGraphView) return false;
            if (this.VisibleInMultipleGraphView != other.VisibleInMultipleGraphView) return false;

            // Includes both the graph and data fields even though a save writes only one tab's
            // set, so two signals that save identically can still differ here.
            if (this.YAxisMinimumValue != other.YAxisMinimumValue) return false;
            if (this.YAxisMaximumValue != other.YAxisMaximumValue) return false;
            if (this.YAxisEnabledSingleGraphView != other.YAxisEnabledSingleGraphView) return false;
            if (this.YAxisDragZoomEnabled != other.YAxisDragZoomEnabled) return false;
            if (this.DataValidityTime != other.DataValidityTime) return false;

            return true;
        }


    }//.. class
}
