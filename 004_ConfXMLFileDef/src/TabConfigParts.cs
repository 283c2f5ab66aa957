/*
 * Holds the per-view settings of a project, and each class here can write itself into an
 * XmlElement it is given and read itself back from one. cantrace_config creates one instance per
 * view and hands each its own element on save and load. HeaderColumn.SaveList and LoadInto are the
 * shared path for column widths, used by the trace, send and column-only views. Loading matches
 * children by element name and ignores names it does not know. It adds to lists and dictionaries
 * without clearing them, so it expects a fresh instance from clearData. Parse failures surface as
 * FormatException or OverflowException, which the project loader wraps in XMLParserException.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace ConfXMLFileDef
{
    /// <summary>
    /// Width of one column of a view. The views key their column lists by COLUMNNAME.
    /// </summary>
    public class HeaderColumn
    {
        public string COLUMNNAME { get; set; }
        public int COLUMNINDEX { get; set; }
        public int COLUMNWIDTH { get; set; }

        public HeaderColumn(string columnName, int columnIndex, int columnWidth)
        {
            COLUMNNAME = columnName;
            COLUMNINDEX = columnIndex;
            COLUMNWIDTH = columnWidth;
        }

        /// <summary>
        /// Writes one "headerColumn" element per entry of headerColumnList.
        /// </summary>
        internal static void SaveList(Dictionary<string, HeaderColumn> headerColumnList, XmlElement myXmlElement, XmlDocument doc)
        {
            // Each entry writes its own COLUMNNAME, not its dictionary key, so a column stored
            // under a different key comes back under its name after a reload. Element order
            // follows the dictionary's enumeration, and cantrace_config.isSameAs compares the
            // saved text, so that order is part of whether two projects match.
            foreach (HeaderColumn column in headerColumnList.Values)
            {
                XmlElement columnElement = ConfigXml.AppendChildXmlElement(myXmlElement, doc, "headerColumn");
                ConfigXml.AppendChildXmlElement(columnElement, doc, "COLUMNNAME", column.COLUMNNAME);
                ConfigXml.AppendChildXmlElement(columnElement, doc, "COLUMNINDEX", column.COLUMNINDEX.ToString());
                ConfigXml.AppendChildXmlElement(columnElement, doc, "COLUMNWIDTH", column.COLUMNWIDTH.ToString());
            }
        }

        /// <summary>
        /// Adds the column of a "headerColumn" element to headerColumnList; other elements are
        /// ignored.
        /// </summary>
        internal static void LoadInto(Dictionary<string, HeaderColumn> headerColumnList, XmlElement columnElement)
        {
            // The trace and send tabs route every child they do not recognise here, so this guard
            // is what quietly drops unknown elements instead of failing.
            if (columnElement.Name != "headerColumn") return;
            // Starts from a null name, index 0 and width 0, so a headerColumn lacking a child
            // keeps that default. For example, one with only COLUMNNAME "Id" and COLUMNWIDTH "80"
            // loads as index 0, width 80.
            HeaderColumn column = new HeaderColumn(null, 0, 0);
            // The cast to XmlElement throws InvalidCastException on a comment or text node among
            // the children. The project loader wraps that, like the FormatException or
            // OverflowException from Int32.Parse, in XMLParserException.
            foreach (XmlElement childElement in columnElement.ChildNodes)
            {
                if (childElement.Name == "COLUMNNAME") column.COLUMNNAME = childElement.InnerText;
                else if (childElement.Name == "COLUMNINDEX") column.COLUMNINDEX = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "COLUMNWIDTH") column.COLUMNWIDTH = Int32.Parse(childElement.InnerText);
            }
            // Indexer assignment, not Add, so a second column with the same name replaces the
            // first instead of throwing. A column without COLUMNNAME lands under the empty-string
            // key.
            headerColumnList[column.COLUMNNAME ?? string.Empty] = column;
        }
    }

    /// <summary>
    /// Column widths of a view that saves nothing else (Data tab, CANopen node scanner).
    /// </summary>
    public class header_columns_config
    {
        /// <summary>
        /// Keyed by column name. Loading adds to it without clearing, so a reload into the same
        /// instance merges with the columns already there.
        /// </summary>
        public Dictionary<string, HeaderColumn> _headerColumnList = new Dictionary<string, HeaderColumn>();

        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            HeaderColumn.SaveList(_headerColumnList, myXmlElement, doc);
        }

        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            // Every child goes to LoadInto, so a dataTab element may carry other children without
            // failing; only headerColumn entries are read.
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                HeaderColumn.LoadInto(_headerColumnList, childElement);
            }
        }
    }

    /// <summary>
    /// Trace tab: display flags, the protocol interpretation and the column widths.
    /// </summary>
    public class trace_tab_config
    {
        public bool SHOWGRIDS { get; set; }
        public bool FIXEDVIEW { get; set; }
        public bool DELTATIME { get; set; }
        public bool isColorsShown { get; set; }
        /// <summary>
        /// The three interpretation flags are saved and loaded independently. Nothing in this class
        /// makes them exclusive, so whatever combination the file holds is restored as it stands.
        /// </summary>
        public bool NoneInterpretation { get; set; }
        public bool CANopenInterpretation { get; set; }
        public bool J1939Interpretation { get; set; }
        public Dictionary<string, HeaderColumn> _headerColumnList = new Dictionary<string, HeaderColumn>();

        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            // Flags go out as text from ConfigXml.BoolText and come back through
            // ConfigXml.ParseBool, so the two must stay paired for a value to survive a round
            // trip.
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "SHOWGRIDS", ConfigXml.BoolText(SHOWGRIDS));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "FIXEDVIEW", ConfigXml.BoolText(FIXEDVIEW));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "DELTATIME", ConfigXml.BoolText(DELTATIME));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "isColorsShown", ConfigXml.BoolText(isColorsShown));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "NoneInterpretation", ConfigXml.BoolText(NoneInterpretation));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "CANopenInterpretation", ConfigXml.BoolText(CANopenInterpretation));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "J1939Interpretation", ConfigXml.BoolText(J1939Interpretation));
            // Columns follow the flags on save, but load matches by name and accepts them in any
            // order.
            HeaderColumn.SaveList(_headerColumnList, myXmlElement, doc);
        }

        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                // A flag whose element is absent keeps its current value, false on a fresh
                // instance. The final else sends every other child to LoadInto, which keeps
                // headerColumn elements and drops the rest.
                if (childElement.Name == "SHOWGRIDS") SHOWGRIDS = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "FIXEDVIEW") FIXEDVIEW = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "DELTATIME") DELTATIME = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "isColorsShown") isColorsShown = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "NoneInterpretation") NoneInterpretation = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "CANopenInterpretation") CANopenInterpretation = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "J1939Interpretation") J1939Interpretation = ConfigXml.ParseBool(childElement);
                else HeaderColumn.LoadInto(_headerColumnList, childElement);
            }
        }
    }

    /// <summary>
    /// The first eight data bytes of a send frame.
    /// </summary>
    public class can_send_data
    {
        /// <summary>
        /// There are eight separate fields rather than an array. Each is saved and loaded on its
        /// own, whatever DLC says.
        /// </summary>
        public byte DATA_0, DATA_1, DATA_2, DATA_3, DATA_4, DATA_5, DATA_6, DATA_7;
    }

    /// <summary>
    /// One row of the Send tab.
    /// </summary>
    public class can_send_frame
    {
        public int ChannelNumber { get; set; }
        /// <summary>
        /// Loaded with UInt32.Parse, so negative or too-large text throws OverflowException.
        /// </summary>
        public UInt32 Id_32bit { get; set; }
        /// <summary>
        /// The byte type limits this to 0 to 255; Byte.Parse rejects "256" with OverflowException.
        /// </summary>
        public byte DLC { get; set; }
        public bool Extended { get; set; }
        public bool RTR { get; set; }
        public bool FDF { get; set; }
        public bool BRS { get; set; }
        public int Burst { get; set; }
        public string Comment { get; set; }
        public int Intervall { get; set; }
        /// <summary>
        /// Saved and loaded separately from ChannelNumber; nothing here ties the two together.
        /// </summary>
        public int Channel { get; set; }
        public string TXRX { get; set; }
        /// <summary>
        /// Created along with the frame, so the DATA_n fields start at zero, and load writes into
        /// this same instance.
        /// </summary>
        public can_send_data _data = new can_send_data();

        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "ChannelNumber", ChannelNumber.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "Id_32bit", Id_32bit.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "DLC", DLC.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "Extended", ConfigXml.BoolText(Extended));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "RTR", ConfigXml.BoolText(RTR));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "FDF", ConfigXml.BoolText(FDF));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "BRS", ConfigXml.BoolText(BRS));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "Burst", Burst.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "Comment", Comment);
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "Intervall", Intervall.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "Channel", Channel.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "TXRX", TXRX);
            // All eight data bytes are written even when DLC is smaller. For example, a frame with
            // DLC 2 still saves DATA_2 to DATA_7, as 0 unless they were set.
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "DATA_0", _data.DATA_0.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "DATA_1", _data.DATA_1.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "DATA_2", _data.DATA_2.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "DATA_3", _data.DATA_3.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "DATA_4", _data.DATA_4.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "DATA_5", _data.DATA_5.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "DATA_6", _data.DATA_6.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "DATA_7", _data.DATA_7.ToString());
        }

        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            // Matched by name, so element order in the file does not matter. A missing element
            // leaves its field at the value it had, and unknown names are ignored. A value outside
            // its type's range, such as DATA_0 "300", throws OverflowException.
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                if (childElement.Name == "ChannelNumber") ChannelNumber = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "Id_32bit") Id_32bit = UInt32.Parse(childElement.InnerText);
                else if (childElement.Name == "DLC") DLC = Byte.Parse(childElement.InnerText);
                else if (childElement.Name == "Extended") Extended = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "RTR") RTR = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "FDF") FDF = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "BRS") BRS = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "Burst") Burst = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "Comment") Comment = childElement.InnerText;
                else if (childElement.Name == "Intervall") Intervall = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "Channel") Channel = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "TXRX") TXRX = childElement.InnerText;
                else if (childElement.Name == "DATA_0") _data.DATA_0 = Byte.Parse(childElement.InnerText);
                else if (childElement.Name == "DATA_1") _data.DATA_1 = Byte.Parse(childElement.InnerText);
                else if (childElement.Name == "DATA_2") _data.DATA_2 = Byte.Parse(childElement.InnerText);
                else if (childElement.Name == "DATA_3") _data.DATA_3 = Byte.Parse(childElement.InnerText);
                else if (childElement.Name == "DATA_4") _data.DATA_4 = Byte.Parse(childElement.InnerText);
                else if (childElement.Name == "DATA_5") _data.DATA_5 = Byte.Parse(childElement.InnerText);
                else if (childElement.Name == "DATA_6") _data.DATA_6 = Byte.Parse(childElement.InnerText);
                else if (childElement.Name == "DATA_7") _data.DATA_7 = Byte.Parse(childElement.InnerText);
            }
        }
    }

    /// <summary>
    /// Send tab: the column widths and the frames ("canSendFrame" elements).
    /// </summary>
    public class send_tab_frame
    {
        public Dictionary<string, HeaderColumn> _headerColumnList = new Dictionary<string, HeaderColumn>();
        /// <summary>
        /// Row order of the Send tab. Load appends in document order, so rows come back in the
        /// order they were saved.
        /// </summary>
        public List<can_send_frame> cansendframeList = new List<can_send_frame>();

        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            // Columns are written before the frames, but load accepts the two kinds interleaved.
            HeaderColumn.SaveList(_headerColumnList, myXmlElement, doc);
            foreach (can_send_frame frame in cansendframeList)
            {
                // Each frame writes its fields into its own new canSendFrame element.
                frame.ProcessSaveElements(ConfigXml.AppendChildXmlElement(myXmlElement, doc, "canSendFrame"), doc);
            }
        }

        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                // Each canSendFrame element makes a new frame rather than reusing one, so several
                // elements give several rows; every other child goes to LoadInto.
                if (childElement.Name == "canSendFrame")
                {
                    can_send_frame frame = new can_send_frame();
                    frame.ProcessLoadElements(childElement);
                    cansendframeList.Add(frame);
                }
                else HeaderColumn.LoadInto(_headerColumnList, childElement);
            }
        }
    }

    /// <summary>
    /// Graph tab: view state, legend sizes, the graph signals ("signalsInUse" elements) and
    /// their data cursors ("datacursor" elements).
    /// </summary>
    public class graph_tab_config
    {
        public int VIEWSTATE { get; set; }
        public bool COLLAPSEDSTATE { get; set; }
        public int LEGENDWIDTH { get; set; }
        public int LEGENDNAMECOLUMNWIDTH { get; set; }
        public int TARGET_MULTIVIEW_SCROLLSIZE { get; set; }
        /// <summary>
        /// Filled on load through the element constructors of ConfiguredSignalXml and
        /// ConfiguredDatacursorXml. Entries are appended and never cleared here.
        /// </summary>
        public List<ConfiguredSignalXml> GraphSignalsInUseList = new List<ConfiguredSignalXml>();
        public List<ConfiguredDatacursorXml> GraphDatacursorList = new List<ConfiguredDatacursorXml>();

        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "VIEWSTATE", VIEWSTATE.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "COLLAPSEDSTATE", ConfigXml.BoolText(COLLAPSEDSTATE));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "LEGENDWIDTH", LEGENDWIDTH.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "LEGENDNAMECOLUMNWIDTH", LEGENDNAMECOLUMNWIDTH.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "TARGET_MULTIVIEW_SCROLLSIZE", TARGET_MULTIVIEW_SCROLLSIZE.ToString());
            foreach (ConfiguredSignalXml signal in GraphSignalsInUseList)
            {
                // Signals are written before data cursors. Each gets its own element and the
                // literal "Graph" as third argument.
                signal.ProcessSaveElements(ConfigXml.AppendChildXmlElement(myXmlElement, doc, "signalsInUse"), doc, "Graph");
            }
            foreach (ConfiguredDatacursorXml datacursor in GraphDatacursorList)
            {
                datacursor.ProcessSaveElements(ConfigXml.AppendChildXmlElement(myXmlElement, doc, "datacursor"), doc, "Graph");
            }
        }

        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                // Unlike the trace and send tabs, this view has no column list: children not
                // matched here, headerColumn included, are skipped.
                if (childElement.Name == "VIEWSTATE") VIEWSTATE = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "COLLAPSEDSTATE") COLLAPSEDSTATE = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "LEGENDWIDTH") LEGENDWIDTH = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "LEGENDNAMECOLUMNWIDTH") LEGENDNAMECOLUMNWIDTH = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "TARGET_MULTIVIEW_SCROLLSIZE") TARGET_MULTIVIEW_SCROLLSIZE = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "signalsInUse") GraphSignalsInUseList.Add(new ConfiguredSignalXml(childElement));
                else if (childElement.Name == "datacursor") GraphDatacursorList.Add(new ConfiguredDatacursorXml(childElement));
            }
        }
    }
}
