using System;
using System.Text;
using System.Xml;
using ConfigurationXMLParser;

namespace ConfXMLFileDef
{
    /// <summary>
    /// A whole project of the CAN logger, as kept in one project file: devices, databases, the
    /// views' settings, tab layout, logging, the DBC logger, the pause buffer and the script.
    /// Each part is written as one child element of the root "cantrace_config" element.
    /// </summary>
    public class cantrace_config
    {
        private const string RootElementName = "cantrace_config";

        public xml_information _xmlInformation;
        public hardware_interfaces _hardwareInterfases;
        public show_tabs _showTabs;
        public tab_grid _tabGrid;
        public floating_windows _floatingWindows;
        public dbc_logger _DBCLogger;
        public cantrace_database _cantraceDatabase;
        public general_settings _generalSettings;
        public scripting_tab_config _scriptingTabConfig;
        public trace_tab_config _traceTabConfig;
        public send_tab_frame _sendtabframe;
        public header_columns_config _dataTabConfig;
        public header_columns_config _canopenNodeScannerTabConfig;
        public graph_tab_config _graphTabConfig;
        /// <summary>
        /// The logging settings. clearData leaves them in place.
        /// </summary>
        public LoggingSettings log;

        public cantrace_config(string defaultDocPath)
        {
            log = new LoggingSettings(defaultDocPath);
            clearData();
        }

        /// <summary>
        /// An empty project with a copy of logSettings, so that later changes to logSettings do
        /// not reach it.
        /// </summary>
        public cantrace_config(LoggingSettings logSettings)
        {
            log = new LoggingSettings(logSettings);
            clearData();
        }

        /// <summary>
        /// Empties every part but the logging settings.
        /// </summary>
        public void clearData()
        {
            _xmlInformation = new xml_information();
            _hardwareInterfases = new hardware_interfaces();
            _showTabs = new show_tabs();
            _tabGrid = new tab_grid();
            _floatingWindows = new floating_windows();
            _DBCLogger = new dbc_logger();
            _cantraceDatabase = new cantrace_database();
            _generalSettings = new general_settings();
            _scriptingTabConfig = new scripting_tab_config();
            _traceTabConfig = new trace_tab_config();
            _sendtabframe = new send_tab_frame();
            _dataTabConfig = new header_columns_config();
            _canopenNodeScannerTabConfig = new header_columns_config();
            _graphTabConfig = new graph_tab_config();
        }

        /// <summary>
        /// Builds the project document. The caller saves it to fileName.
        /// </summary>
        public bool ProcessSaveElements(string fileName, out XmlDocument doc)
        {
            doc = new XmlDocument();
            doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", null));
            XmlElement root = doc.CreateElement(RootElementName);
            doc.AppendChild(root);

            _xmlInformation.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "xmlInformation"), doc);
            _hardwareInterfases.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "hardwareInterfaces"), doc);
            _showTabs.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "showTabs"), doc);
            _tabGrid.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "tabGrid"), doc);
            _floatingWindows.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "floatingWindows"), doc);
            _DBCLogger.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "DBCLogger"), doc);
            log.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "Logging"), doc);
            _cantraceDatabase.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "cantraceDatabase"), doc);
            _generalSettings.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "generalSettings"), doc);
            _scriptingTabConfig.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "scriptingTab"), doc);
            _traceTabConfig.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "traceTab"), doc);
            _sendtabframe.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "sendTab"), doc);
            _dataTabConfig.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "dataTab"), doc);
            _canopenNodeScannerTabConfig.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "canopenNodeScannerTab"), doc);
            _graphTabConfig.ProcessSaveElements(ConfigXml.AppendChildXmlElement(root, doc, "graphTab"), doc);
            return true;
        }

        /// <summary>
        /// Reads a project document into the parts; call clearData first. Throws
        /// XMLParserException when the root is not a project, when the version information is
        /// missing or when a value cannot be read.
        /// </summary>
        public void ProcessLoadElements(XmlElement rootElement)
        {
            if (rootElement == null || rootElement.Name != RootElementName)
            {
                throw new XMLParserException("The file is not a project file (root element \"" + rootElement?.Name + "\").", null);
            }
            try
            {
                foreach (XmlElement childElement in rootElement.ChildNodes)
                {
                    if (childElement.Name == "xmlInformation") _xmlInformation.ProcessLoadElements(childElement);
                    else if (childElement.Name == "hardwareInterfaces") _hardwareInterfases.ProcessLoadElements(childElement);
                    else if (childElement.Name == "showTabs") _showTabs.ProcessLoadElements(childElement);
                    else if (childElement.Name == "tabGrid") _tabGrid.ProcessLoadElements(childElement);
                    else if (childElement.Name == "floatingWindows") _floatingWindows.ProcessLoadElements(childElement);
                    else if (childElement.Name == "DBCLogger") _DBCLogger.ProcessLoadElements(childElement);
                    else if (childElement.Name == "Logging") log.ProcessLoadElements(childElement);
                    else if (childElement.Name == "cantraceDatabase") _cantraceDatabase.ProcessLoadElements(childElement);
                    else if (childElement.Name == "generalSettings") _generalSettings.ProcessLoadElements(childElement);
                    else if (childElement.Name == "scriptingTab") _scriptingTabConfig.ProcessLoadElements(childElement);
                    else if (childElement.Name == "traceTab") _traceTabConfig.ProcessLoadElements(childElement);
                    else if (childElement.Name == "sendTab") _sendtabframe.ProcessLoadElements(childElement);
                    else if (childElement.Name == "dataTab") _dataTabConfig.ProcessLoadElements(childElement);
                    else if (childElement.Name == "canopenNodeScannerTab") _canopenNodeScannerTabConfig.ProcessLoadElements(childElement);
                    else if (childElement.Name == "graphTab") _graphTabConfig.ProcessLoadElements(childElement);
                }
            }
            catch (Exception e) when (e is FormatException || e is OverflowException || e is InvalidCastException)
            {
                throw new XMLParserException("The project file holds a value that cannot be read: " + e.Message, e);
            }
            // The version check on opening reads both stamps.
            if (_xmlInformation.CANTRACEPCVERSION == null || _xmlInformation.CONFIGFILEVERSION == null)
            {
                throw new XMLParserException("The project file has no version information.", null);
            }
        }

        /// <summary>
        /// True when other holds the same project: the same logging settings and the same saved
        /// content in every other part. The version stamps, rewritten on each save, are not
        /// compared.
        /// </summary>
        public bool isSameAs(cantrace_config other)
        {
            if (!log.isSameAs(other.log)) return false;
            return SavedParts() == other.SavedParts();
        }

        private string SavedParts()
        {
            XmlDocument doc;
            ProcessSaveElements(null, out doc);
            StringBuilder parts = new StringBuilder();
            foreach (XmlElement part in doc.DocumentElement.ChildNodes)
            {
                if (part.Name != "xmlInformation" && part.Name != "Logging") parts.Append(part.OuterXml);
            }
            return parts.ToString();
        }
    }
}
