/*
 * Converts a data cursor's settings to and from the child elements of an XML element. The
 * XmlElement constructor reads the children of a "datacursor" element into the properties, and any
 * child that is absent keeps its default. ProcessSaveElements writes the properties back as new
 * children of an element the caller supplies, creating them through the caller's XmlDocument.
 * Equals compares all six properties one by one.
 */
using System;
using System.Xml;

namespace ConfXMLFileDef
{
    public class ConfiguredDatacursorXml
    {
        public string DatacursorName { get; set; }
        public string DatacursorViewstate { get; set; }

        /// <summary>
        /// The default of 0.5 survives when a loaded element has no matching child, which is the
        /// case after any save whose view state is not "Single".
        /// </summary>
        public double DatacursorSingleViewPosition1 { get; set; } = 0.5;
        public double DatacursorSingleViewPosition2 { get; set; }
        public int DatacursorSingleViewStyle { get; set; }

        public bool DatacursorVisible { get; set; } = true;


        public ConfiguredDatacursorXml()
        {

        }
        /// <summary>
        /// Any other element name returns at once with every property at its default. Children are
        /// matched by exact name, unknown names are skipped, and a repeated child overwrites the
        /// earlier value. Non-numeric text makes Double.Parse or Int32.Parse throw.
        /// </summary>
        public ConfiguredDatacursorXml(XmlElement xmlElement)
        {
            if (xmlElement.Name != "datacursor") return;
            foreach (XmlElement xmlElement1 in xmlElement.ChildNodes)
            {
                if (xmlElement1.Name == "DatacursorName")
                {
                    DatacursorName = xmlElement1.InnerText;
                }
                if (xmlElement1.Name == "DatacursorViewstate")
                {
                    DatacursorViewstate = xmlElement1.InnerText;
                }
                if (xmlElement1.Name == "DatacursorSingleViewPosition1")
                {
                    DatacursorSingleViewPosition1 = Double.Parse(xmlElement1.InnerText);
                }
                if (xmlElement1.Name == "DatacursorSingleViewPosition2")
                {
                    DatacursorSingleViewPosition2 = Double.Parse(xmlElement1.InnerText);
                }
                if (xmlElement1.Name == "DatacursorSingleViewStyle")
                {
                    DatacursorSingleViewStyle = Int32.Parse(xmlElement1.InnerText);
                }
                if (xmlElement1.Name == "DatacursorVisible")
                {
                    DatacursorVisible = Boolean.Parse(xmlElement1.InnerText);
                }
            }

        }


        /// <summary>
        /// The positions and style are written only when the view state equals "Single" exactly.
        /// For example, with "Dual" only the name, view state and visibility are written, so
        /// reloading gives Position1 0.5, Position2 0 and style 0.
        /// </summary>
        public Boolean ProcessSaveElements(XmlElement xmlElement, XmlDocument xmlDocument, string tabType)
        {

            AppendChildXmlElement(xmlElement, xmlDocument, "DatacursorName", DatacursorName.ToString());
            AppendChildXmlElement(xmlElement, xmlDocument, "DatacursorViewstate", DatacursorViewstate.ToString());
            if (DatacursorViewstate == "Single")
            {
                AppendChildXmlElement(xmlElement, xmlDocument, "DatacursorSingleViewPosition1", DatacursorSingleViewPosition1.ToString());
                AppendChildXmlElement(xmlElement, xmlDocument, "DatacursorSingleViewPosition2", DatacursorSingleViewPosition2.ToString());
                AppendChildXmlElement(xmlElement, xmlDocument, "DatacursorSingleViewStyle", DatacursorSingleViewStyle.ToString());
                // Lowercase "true" or "false" is what Boolean.Parse reads back on load.
                AppendChildXmlElement(xmlElement, xmlDocument, "DatacursorVisible", (DatacursorVisible)?"true":"false");
            }
            else
            {
                AppendChildXmlElement(xmlElement, xmlDocument, "DatacursorVisible", (DatacursorVisible) ? "true" : "false");
            }
            
            return true;
        }

        private void AppendChildXmlElement(XmlElement parentXmlElement, XmlDocument xmlDocument, string name, string innerText)
        {
            // The new element comes from the document passed in, because AppendChild throws when
            // the parent belongs to a different XmlDocument.
            XmlElement xmlElement = xmlDocument.CreateElement(name);
            xmlElement.InnerText = innerText;


            parentXmlElement.AppendChild(xmlElement);
        }

        /// <summary>
        /// This overloads object.Equals and does not override it, and other must be non-null. The
        /// doubles are compared exactly.
        /// </summary>
        public Boolean Equals(ConfiguredDatacursorXml other)
        {
            if (this.DatacursorName != other.DatacursorName) return false;
            if (this.DatacursorViewstate != other.DatacursorViewstate) return false;
            if (this.DatacursorSingleViewPosition1 != other.DatacursorSingleViewPosition1) return false;
            if (this.DatacursorSingleViewPosition2 != other.DatacursorSingleViewPosition2) return false;
            if (this.DatacursorSingleViewStyle != other.DatacursorSingleViewStyle) return false;
            if (this.DatacursorVisible != other.DatacursorVisible) return false;
            return true;
        }
    }
}
