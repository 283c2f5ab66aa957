/*
 * Turns the parts of a project configuration into XML child elements and back. Each part class
 * pairs ProcessSaveElements, which appends one child per setting under a parent element the caller
 * created, with ProcessLoadElements, which walks that parent's children and sets the matching
 * member by element name. Both go through ConfigXml, so empty text, booleans and element creation
 * behave the same in every part. Lists and dictionaries become one repeated child element per
 * entry, and the loaders append them in file order.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Xml;
using ConfigurationXMLParser;

namespace ConfXMLFileDef
{
    /// <summary>
    /// Writing and reading of child elements, shared by the parts of cantrace_config. Booleans
    /// are written as "true"/"false" and read back case-insensitively, as LoggingSettings does.
    /// </summary>
    internal static class ConfigXml
    {
        /// <summary>
        /// Returns the new element so callers can nest further children under it, as the list and
        /// dictionary savers do.
        /// </summary>
        public static XmlElement AppendChildXmlElement(XmlElement parentXmlElement, XmlDocument xmlDocument, string name)
        {
            XmlElement xmlElement = xmlDocument.CreateElement(name);
            parentXmlElement.AppendChild(xmlElement);
            return xmlElement;
        }

        /// <summary>
        /// A null or empty innerText gives an empty element, which reads back as "".
        /// </summary>
        public static void AppendChildXmlElement(XmlElement parentXmlElement, XmlDocument xmlDocument, string name, string innerText)
        {
            XmlElement xmlElement = AppendChildXmlElement(parentXmlElement, xmlDocument, name);
            // Leaving InnerText unset writes an empty element, so a null property loads back as ""
            // rather than null; for example, a LOGFILENAME of null returns as an empty string.
            if (!string.IsNullOrEmpty(innerText)) xmlElement.InnerText = innerText;
        }

        /// <summary>
        /// Written explicitly because bool.ToString gives "True"; ParseBool accepts either
        /// spelling.
        /// </summary>
        public static string BoolText(bool value)
        {
            return value ? "true" : "false";
        }

        /// <summary>
        /// Any text other than "true" in some letter case, including an empty element or "1", reads
        /// as false.
        /// </summary>
        public static bool ParseBool(XmlElement xmlElement)
        {
            return xmlElement.InnerText.ToLower() == "true";
        }
    }

    /// <summary>
    /// Version stamps of the project file, checked when a project is opened.
    /// </summary>
    public class xml_information
    {
        /// <summary>
        /// The version fields are stored and loaded as plain text; nothing here parses or compares
        /// them.
        /// </summary>
        public string CANTRACEPCVERSION { get; set; }
        public string CONFIGFILEVERSION { get; set; }
        public string LASTDAYEDITED { get; set; }
        public string XMLREVISION { get; set; }

        /// <summary>
        /// Every field is written, even when null, so a saved file always holds all four elements.
        /// </summary>
        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "CANTRACEPCVERSION", CANTRACEPCVERSION);
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "CONFIGFILEVERSION", CONFIGFILEVERSION);
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "LASTDAYEDITED", LASTDAYEDITED);
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "XMLREVISION", XMLREVISION);
        }

        /// <summary>
        /// Children are matched by name in any order. Unknown names are skipped, a missing name
        /// leaves the property as it was, and a repeated name keeps the last value. Every child
        /// node must be an element, since the loop casts each one to XmlElement.
        /// </summary>
        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                if (childElement.Name == "CANTRACEPCVERSION") CANTRACEPCVERSION = childElement.InnerText;
                else if (childElement.Name == "CONFIGFILEVERSION") CONFIGFILEVERSION = childElement.InnerText;
                else if (childElement.Name == "LASTDAYEDITED") LASTDAYEDITED = childElement.InnerText;
                else if (childElement.Name == "XMLREVISION") XMLREVISION = childElement.InnerText;
            }
        }
    }

    /// <summary>
    /// One device channel of the project: its bus settings and, for a log player, its log file.
    /// </summary>
    public class active_can_interface
    {
        /// <summary>
        /// Defaults are false, 0 and null until ProcessLoadElements finds the matching element.
        /// </summary>
        public bool SILENT { get; set; }
        public bool CANFDACTIVE { get; set; }
        public bool CHANNELACTIVE { get; set; }
        public bool REALTIMELOGPLAYBACK { get; set; }
        public bool LOOPPLAYBACK { get; set; }
        public int CANBUSSPEED { get; set; }
        public int CANFDBUSSPEED { get; set; }
        public int PLAYBACKCHANNEL { get; set; }
        public string SAMPLINGPOINT { get; set; }
        public string SAMPLINGPOINTFD { get; set; }
        public string SERIALNUMBER { get; set; }
        public string INSTANCENAME { get; set; }
        public string VENDORNAME { get; set; }
        public string LOGFILENAME { get; set; }

        /// <summary>
        /// Booleans go through BoolText and integers through ToString, so each one loads back with
        /// ParseBool or Int32.Parse.
        /// </summary>
        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "SILENT", ConfigXml.BoolText(SILENT));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "CANFDACTIVE", ConfigXml.BoolText(CANFDACTIVE));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "CHANNELACTIVE", ConfigXml.BoolText(CHANNELACTIVE));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "REALTIMELOGPLAYBACK", ConfigXml.BoolText(REALTIMELOGPLAYBACK));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "LOOPPLAYBACK", ConfigXml.BoolText(LOOPPLAYBACK));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "CANBUSSPEED", CANBUSSPEED.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "CANFDBUSSPEED", CANFDBUSSPEED.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "PLAYBACKCHANNEL", PLAYBACKCHANNEL.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "SAMPLINGPOINT", SAMPLINGPOINT);
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "SAMPLINGPOINTFD", SAMPLINGPOINTFD);
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "SERIALNUMBER", SERIALNUMBER);
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "INSTANCENAME", INSTANCENAME);
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "VENDORNAME", VENDORNAME);
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "LOGFILENAME", LOGFILENAME);
        }

        /// <summary>
        /// The integer elements are read with Int32.Parse, so an empty or non-numeric CANBUSSPEED,
        /// CANFDBUSSPEED or PLAYBACKCHANNEL throws FormatException and stops the load.
        /// </summary>
        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                if (childElement.Name == "SILENT") SILENT = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "CANFDACTIVE") CANFDACTIVE = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "CHANNELACTIVE") CHANNELACTIVE = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "REALTIMELOGPLAYBACK") REALTIMELOGPLAYBACK = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "LOOPPLAYBACK") LOOPPLAYBACK = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "CANBUSSPEED") CANBUSSPEED = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "CANFDBUSSPEED") CANFDBUSSPEED = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "PLAYBACKCHANNEL") PLAYBACKCHANNEL = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "SAMPLINGPOINT") SAMPLINGPOINT = childElement.InnerText;
                else if (childElement.Name == "SAMPLINGPOINTFD") SAMPLINGPOINTFD = childElement.InnerText;
                else if (childElement.Name == "SERIALNUMBER") SERIALNUMBER = childElement.InnerText;
                else if (childElement.Name == "INSTANCENAME") INSTANCENAME = childElement.InnerText;
                else if (childElement.Name == "VENDORNAME") VENDORNAME = childElement.InnerText;
                else if (childElement.Name == "LOGFILENAME") LOGFILENAME = childElement.InnerText;
            }
        }
    }

    /// <summary>
    /// The project's device channels, one "activeCanInterface" element each.
    /// </summary>
    public class hardware_interfaces
    {
        /// <summary>
        /// Stored on its own; loading does not compare it with the number of entries in
        /// activeCanInterfaseList.
        /// </summary>
        public int SOFTWARECHANNELCOUNT;
        public List<active_can_interface> activeCanInterfaseList = new List<active_can_interface>();

        /// <summary>
        /// SOFTWARECHANNELCOUNT is written before the interfaces, though the loader accepts the two
        /// in either order.
        /// </summary>
        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "SOFTWARECHANNELCOUNT", SOFTWARECHANNELCOUNT.ToString());
            foreach (active_can_interface activeCanInterface in activeCanInterfaseList)
            {
                // Each interface gets a fresh activeCanInterface element and writes its settings
                // into it, so list order is file order.
                activeCanInterface.ProcessSaveElements(ConfigXml.AppendChildXmlElement(myXmlElement, doc, "activeCanInterface"), doc);
            }
        }

        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                if (childElement.Name == "SOFTWARECHANNELCOUNT")
                {
                    SOFTWARECHANNELCOUNT = Int32.Parse(childElement.InnerText);
                }
                else if (childElement.Name == "activeCanInterface")
                {
                    // Each element becomes a new object appended to the list, so loading into an
                    // object that already holds entries keeps those too.
                    active_can_interface activeCanInterface = new active_can_interface();
                    activeCanInterface.ProcessLoadElements(childElement);
                    activeCanInterfaseList.Add(activeCanInterface);
                }
            }
        }
    }

    /// <summary>
    /// Which tabs the View menu shows.
    /// </summary>
    public class show_tabs
    {
        /// <summary>
        /// Each flag is written as its own element and stays false when its element is absent.
        /// </summary>
        public bool TRACETAB { get; set; }
        public bool STATISTICTAB { get; set; }
        public bool SENDTAB { get; set; }
        public bool GRAPHTAB { get; set; }
        public bool DATATAB { get; set; }
        public bool CANOPENNODESCANNER { get; set; }
        public bool SCRIPTINGTAB { get; set; }

        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "TRACETAB", ConfigXml.BoolText(TRACETAB));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "STATISTICTAB", ConfigXml.BoolText(STATISTICTAB));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "SENDTAB", ConfigXml.BoolText(SENDTAB));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "GRAPHTAB", ConfigXml.BoolText(GRAPHTAB));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "DATATAB", ConfigXml.BoolText(DATATAB));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "CANOPENNODESCANNER", ConfigXml.BoolText(CANOPENNODESCANNER));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "SCRIPTINGTAB", ConfigXml.BoolText(SCRIPTINGTAB));
        }

        /// <summary>
        /// Read like the other parts: by name, in any order, with the last repeated element
        /// winning.
        /// </summary>
        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                if (childElement.Name == "TRACETAB") TRACETAB = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "STATISTICTAB") STATISTICTAB = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "SENDTAB") SENDTAB = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "GRAPHTAB") GRAPHTAB = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "DATATAB") DATATAB = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "CANOPENNODESCANNER") CANOPENNODESCANNER = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "SCRIPTINGTAB") SCRIPTINGTAB = ConfigXml.ParseBool(childElement);
            }
        }
    }

    /// <summary>
    /// Layout of the docked tabs: the grid mode, the splitter positions and the section of each
    /// page that is not in the first section, keyed by page name.
    /// </summary>
    public class tab_grid
    {
        /// <summary>
        /// MODE, SPLITX and SPLITY are stored as decimal text and read back with Int32.Parse.
        /// </summary>
        public int MODE;
        public int SPLITX;
        public int SPLITY;
        /// <summary>
        /// Keys are unique in the dictionary, so a page has at most one section.
        /// </summary>
        public Dictionary<string, int> SECTIONS = new Dictionary<string, int>();

        /// <summary>
        /// The three integers come first, then one section element per dictionary entry.
        /// </summary>
        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "MODE", MODE.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "SPLITX", SPLITX.ToString());
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "SPLITY", SPLITY.ToString());
            // Each entry becomes a "section" element holding PAGENAME and SECTION; for example,
            // Trace in section 2 gives
            // <section><PAGENAME>Trace</PAGENAME><SECTION>2</SECTION></section>.
            foreach (KeyValuePair<string, int> section in SECTIONS)
            {
                XmlElement sectionElement = ConfigXml.AppendChildXmlElement(myXmlElement, doc, "section");
                ConfigXml.AppendChildXmlElement(sectionElement, doc, "PAGENAME", section.Key);
                ConfigXml.AppendChildXmlElement(sectionElement, doc, "SECTION", section.Value.ToString());
            }
        }

        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                if (childElement.Name == "MODE") MODE = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "SPLITX") SPLITX = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "SPLITY") SPLITY = Int32.Parse(childElement.InnerText);
                else if (childElement.Name == "section")
                {
                    // pageName starts as null so a section without PAGENAME can be told apart and
                    // dropped, while a section without SECTION maps its page to 0.
                    string pageName = null;
                    int section = 0;
                    foreach (XmlElement sectionElement in childElement.ChildNodes)
                    {
                        if (sectionElement.Name == "PAGENAME") pageName = sectionElement.InnerText;
                        else if (sectionElement.Name == "SECTION") section = Int32.Parse(sectionElement.InnerText);
                    }
                    // The indexer overwrites, so a page listed twice keeps the section read last
                    // instead of throwing as Add would.
                    if (pageName != null) SECTIONS[pageName] = section;
                }
            }
        }
    }

    /// <summary>
    /// The tab pages' windows, floating or docked, one "floatingWindow" element each.
    /// </summary>
    public class floating_windows
    {
        public List<floating_window> WINDOWS = new List<floating_window>();

        /// <summary>
        /// Nothing is written for an empty list, and loading such a part leaves WINDOWS empty.
        /// </summary>
        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            foreach (floating_window window in WINDOWS)
            {
                XmlElement windowElement = ConfigXml.AppendChildXmlElement(myXmlElement, doc, "floatingWindow");
                ConfigXml.AppendChildXmlElement(windowElement, doc, "PAGENAME", window.PAGENAME);
                // The Rectangle is split into four integer elements, since the XML holds only
                // text.
                ConfigXml.AppendChildXmlElement(windowElement, doc, "X", window.BOUNDS.X.ToString());
                ConfigXml.AppendChildXmlElement(windowElement, doc, "Y", window.BOUNDS.Y.ToString());
                ConfigXml.AppendChildXmlElement(windowElement, doc, "WIDTH", window.BOUNDS.Width.ToString());
                ConfigXml.AppendChildXmlElement(windowElement, doc, "HEIGHT", window.BOUNDS.Height.ToString());
                ConfigXml.AppendChildXmlElement(windowElement, doc, "MAXIMIZED", ConfigXml.BoolText(window.MAXIMIZED));
                ConfigXml.AppendChildXmlElement(windowElement, doc, "FLOATING", ConfigXml.BoolText(window.FLOATING));
            }
        }

        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement windowElement in myXmlElement.ChildNodes)
            {
                // Other child elements are skipped, so only floatingWindow entries become windows.
                if (windowElement.Name != "floatingWindow") continue;
                // The window starts with no page name, empty bounds and both flags false; its
                // children then overwrite what they hold.
                floating_window window = new floating_window(null, Rectangle.Empty, false, false);
                // Bounds are gathered in a local Rectangle and assigned once after the loop, and a
                // missing part stays 0: X 10, Y 20 and WIDTH 300 with no HEIGHT give (10, 20, 300,
                // 0).
                Rectangle bounds = Rectangle.Empty;
                foreach (XmlElement childElement in windowElement.ChildNodes)
                {
                    if (childElement.Name == "PAGENAME") window.PAGENAME = childElement.InnerText;
                    else if (childElement.Name == "X") bounds.X = Int32.Parse(childElement.InnerText);
                    else if (childElement.Name == "Y") bounds.Y = Int32.Parse(childElement.InnerText);
                    else if (childElement.Name == "WIDTH") bounds.Width = Int32.Parse(childElement.InnerText);
                    else if (childElement.Name == "HEIGHT") bounds.Height = Int32.Parse(childElement.InnerText);
                    else if (childElement.Name == "MAXIMIZED") window.MAXIMIZED = ConfigXml.ParseBool(childElement);
                    else if (childElement.Name == "FLOATING") window.FLOATING = ConfigXml.ParseBool(childElement);
                }
                window.BOUNDS = bounds;
                WINDOWS.Add(window);
            }
        }
    }

    /// <summary>
    /// Settings of the logger that writes database-decoded messages.
    /// </summary>
    public class dbc_logger
    {
        /// <summary>
        /// DESTINATIONDIRECTORY is plain text; a null value saves as an empty element and loads as
        /// "".
        /// </summary>
        public string DESTINATIONDIRECTORY { get; set; }
        public bool ISACTIVATED { get; set; }
        public bool ISLOGGINGALLKNOWNMESSAGES { get; set; }

        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "DESTINATIONDIRECTORY", DESTINATIONDIRECTORY);
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "ISACTIVATED", ConfigXml.BoolText(ISACTIVATED));
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "ISLOGGINGALLKNOWNMESSAGES", ConfigXml.BoolText(ISLOGGINGALLKNOWNMESSAGES));
        }

        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                if (childElement.Name == "DESTINATIONDIRECTORY") DESTINATIONDIRECTORY = childElement.InnerText;
                else if (childElement.Name == "ISACTIVATED") ISACTIVATED = ConfigXml.ParseBool(childElement);
                else if (childElement.Name == "ISLOGGINGALLKNOWNMESSAGES") ISLOGGINGALLKNOWNMESSAGES = ConfigXml.ParseBool(childElement);
            }
        }
    }

    /// <summary>
    /// One database file associated with a software channel.
    /// </summary>
    public class associate_database
    {
        /// <summary>
        /// associate_database has no save or load of its own; cantrace_database writes and reads
        /// its three elements.
        /// </summary>
        public string DatabaseFilePath { get; set; }
        public string NAME { get; set; }
        public int ASSIGNEDCHANNEL { get; set; }
    }

    /// <summary>
    /// The associated databases ("associateDatabase" elements) and the Data tab's signals
    /// ("signalsInUse" elements).
    /// </summary>
    public class cantrace_database
    {
        public List<associate_database> associateDatabaseList = new List<associate_database>();
        public List<ConfiguredSignalXml> signalsInUseList = new List<ConfiguredSignalXml>();

        /// <summary>
        /// All databases are written before all signals, but the loader does not depend on that
        /// order.
        /// </summary>
        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            foreach (associate_database database in associateDatabaseList)
            {
                XmlElement databaseElement = ConfigXml.AppendChildXmlElement(myXmlElement, doc, "associateDatabase");
                ConfigXml.AppendChildXmlElement(databaseElement, doc, "DatabaseFilePath", database.DatabaseFilePath);
                ConfigXml.AppendChildXmlElement(databaseElement, doc, "NAME", database.NAME);
                ConfigXml.AppendChildXmlElement(databaseElement, doc, "ASSIGNEDCHANNEL", database.ASSIGNEDCHANNEL.ToString());
            }
            foreach (ConfiguredSignalXml signal in signalsInUseList)
            {
                // Each signal writes itself into its own signalsInUse element through
                // ConfiguredSignalXml, which is also passed "Data".
                signal.ProcessSaveElements(ConfigXml.AppendChildXmlElement(myXmlElement, doc, "signalsInUse"), doc, "Data");
            }
        }

        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                // associateDatabase and signalsInUse elements may be interleaved; each kind is
                // appended to its own list in file order.
                if (childElement.Name == "associateDatabase")
                {
                    associate_database database = new associate_database();
                    // A database element lacking a child keeps null or 0 for it, and
                    // ASSIGNEDCHANNEL must be numeric or Int32.Parse throws.
                    foreach (XmlElement databaseElement in childElement.ChildNodes)
                    {
                        if (databaseElement.Name == "DatabaseFilePath") database.DatabaseFilePath = databaseElement.InnerText;
                        else if (databaseElement.Name == "NAME") database.NAME = databaseElement.InnerText;
                        else if (databaseElement.Name == "ASSIGNEDCHANNEL") database.ASSIGNEDCHANNEL = Int32.Parse(databaseElement.InnerText);
                    }
                    associateDatabaseList.Add(database);
                }
                else if (childElement.Name == "signalsInUse")
                {
                    // The signal is built from the whole signalsInUse element by its constructor.
                    signalsInUseList.Add(new ConfiguredSignalXml(childElement));
                }
            }
        }
    }

    /// <summary>
    /// Size of the buffer that holds messages while the trace is paused.
    /// </summary>
    public class general_settings
    {
        /// <summary>
        /// Saved as decimal text and read back with Int32.Parse; it stays 0 when the element is
        /// absent.
        /// </summary>
        public int PAUSEBUFFERSIZE;

        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "PAUSEBUFFERSIZE", PAUSEBUFFERSIZE.ToString());
        }

        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                if (childElement.Name == "PAUSEBUFFERSIZE") PAUSEBUFFERSIZE = Int32.Parse(childElement.InnerText);
            }
        }
    }

    /// <summary>
    /// The script of the Scripting tab, lines joined with "\n".
    /// </summary>
    public class scripting_tab_config
    {
        /// <summary>
        /// Saved as the text of a single Script element; a null or empty script comes back as "".
        /// </summary>
        public string Script;

        public void ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            ConfigXml.AppendChildXmlElement(myXmlElement, doc, "Script", Script);
        }

        public void ProcessLoadElements(XmlElement myXmlElement)
        {
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                // With several Script elements, the last one wins.
                if (childElement.Name == "Script") Script = childElement.InnerText;
            }
        }
    }
}
