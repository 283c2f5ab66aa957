/*
 * Reads and writes a configuration file made of a head, a set of module elements and a graph
 * section. Load checks the root namespace, validates against a schema held in the assembly
 * resources, parses the head inline, then hands the module and graph nodes to ParseModules and
 * ParseGraph. Save rebuilds the same three sections in that order and writes them to
 * ConfigFileName. Module elements are kept as raw XmlNode objects keyed by namespace, so they
 * round-trip unchanged.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Schema;
using System.IO;
using System.Text;
using System.Globalization;
using Fenlerio.UsbKit;

namespace Fenlerio.UsbKit
{
	public class DAQConfig
	{
#region Members
		// Properties
		protected const string FILE_EXTENSION   = ".ucf";
		protected const string FILE_DESCRIPTION = "USBKit Configuration File";
		protected const string FILE_VERSION     = "device-config-1.1";
		protected const string FILE_SCHEMA_PATH = "http://www.devicemaker.example/schema/format/device-config-1.1";
		protected const string FILE_SCHEMA_DOC  = "device-config-1.1.xsd";

		/// <summary>
		/// Holds the version text as read, even when it does not match FILE_VERSION; null until
		/// Load reaches a version element.
		/// </summary>
		protected string m_Version;

		public string ConfigFileName;

		// Parsed configuration data
		public Dictionary<string, XmlNode> Modules;
		public List<string> GraphParams;

		// Settings
		public string Description;
		public int    Cadence;
		public string LogFileName;
		public AuxInputModeEnum AuxInputMode;
		public string Aux1Desc;
		public DeviceViewType Aux1Association;
		public string Aux2Desc;
		public DeviceViewType Aux2Association;

		public string FileDescription
		{
			get { return FILE_DESCRIPTION; }
		}

		public string FileExtension
		{
			get { return FILE_EXTENSION; }
		}
#endregion

#region Methods
		public bool Load()
		{
			// If the file has no mods or graph element, that node stays null and the matching
			// parse step fails inside its catch, so Load returns false.
			XmlNode ModsNode, GraphNode;
			
			// Load the file etc.
			if (!LoadFromFile(ConfigFileName, out ModsNode, out GraphNode)) return false;

			// Parse modules
			if (!ParseModules(ModsNode)) return false;

			// Parse the graph
			if (!ParseGraph(GraphNode)) return false;

			return true;
		}

		protected bool LoadFromFile(string sPath, out XmlNode Mods, out XmlNode Graph)
		{
			// Lets do the old switcheroo
			Mods = null;
			Graph = null;

			// Only a missing file or directory, malformed XML and schema errors become false;
			// other exceptions, such as access denial, reach the caller.
			try
			{
				System.Resources.ResourceManager RM = new System.Resources.ResourceManager("Fenlerio.UsbKit.Properties.Resources", typeof(DAQConfig).Assembly);
				XmlSchema xsd = XmlSchema.Read(new System.IO.StringReader(RM.GetString("DEVICE_SCHEMA_IMPL")), null);

				// Load configuration document
				XmlDocument Doc = new XmlDocument();
				Doc.XmlResolver = null;
				Doc.Load(sPath);
				// A root in any other namespace is rejected before the schema is applied.
				if (Doc.DocumentElement.NamespaceURI != FILE_SCHEMA_PATH) return false;
				Doc.Schemas.Add(xsd);
				// With no handler, a validation error is thrown as an
				// XmlSchemaValidationException, which the XmlSchemaException catch turns into
				// false.
				Doc.Validate(null);

				// Process it a bit.
				foreach (XmlNode Ptr in Doc.DocumentElement.ChildNodes)
				{
					switch (Ptr.Name)
					{
						case "head":
							if (!ParseHead(Ptr)) return false;
							break;
						case "mods":
							Mods = Ptr;
							break;
						case "graph":
							Graph = Ptr;
							break;
						default:
							// Any other child of the root, a comment node included, fails the
							// load.
							return false;
					}
				}

				return true;
			}
			catch (FileNotFoundException)
			{
				return false;
			}
			catch (DirectoryNotFoundException)
			{
				return false;
			}
			catch (XmlException)
			{
				return false;
			}
			catch (XmlSchemaException )
			{
				return false;
			}
		}

		protected bool ParseHead(XmlNode Ptr)
		{
			// Process it a bit.
			foreach (XmlNode Node in Ptr.ChildNodes)
			{
				switch (Node.Name)
				{
					case "version":
						m_Version = Node.InnerText;
						// The version must match exactly; head elements other than version and
						// description are ignored.
						if (m_Version != FILE_VERSION) return false;
						break;
					case "description":
						Description = Node.InnerText;
						break;
				}
			}

			return true;
		}

		protected bool ParseModules(XmlNode ModsNode)
		{
			try
			{
				// The dictionary is replaced first, so a failed parse leaves it partly filled.
				Modules = new Dictionary<string, XmlNode>();

				foreach (XmlNode ModNode in ModsNode.ChildNodes)
				{
					if (ModNode.NodeType != XmlNodeType.Element) return false;
					if (ModNode.Name != "device") return false;
					// A module must sit in its own namespace, not the configuration's; that
					// namespace is also its key, so two modules sharing one make Add throw and the
					// parse return false.
					if (ModNode.NamespaceURI == FILE_SCHEMA_PATH) return false;

					Modules.Add(ModNode.NamespaceURI, ModNode);
				}
			}
			catch
			{
				return false;
			}

			return true;
		}

		protected bool ParseGraph(XmlNode Graph)
		{
			Dictionary<string, DeviceViewType> DeviceMap;
			Dictionary<string, AuxInputModeEnum> ModeMap;

			try
			{
				DeviceMap = new Dictionary<string, DeviceViewType >();
				DeviceMap.Add("temp", DeviceViewType.TempController);
				DeviceMap.Add("laser", DeviceViewType.LaserDriver);
				DeviceMap.Add("system", DeviceViewType.System);

				ModeMap = new Dictionary<string,AuxInputModeEnum>();
				ModeMap.Add("diff", AuxInputModeEnum.AuxDifferential);
				ModeMap.Add("se", AuxInputModeEnum.AuxSingleEnded);

				foreach (XmlNode Node in Graph.ChildNodes)
				{
					switch (Node.Name)
					{
						case "cadence":
							// An empty element has no FirstChild, so the null dereference lands in
							// the catch and the parse fails; the other FirstChild reads below
							// behave the same, and fields set earlier keep their values.
							if (!Int32.TryParse(Node.FirstChild.Value, out Cadence)) return false;
							break;
						case "file":
							this.LogFileName = Node.InnerText;
							break;
						case "auxmode":
							// A value not in the map, such as "SE", throws KeyNotFoundException
							// and is caught below as a failure.
							AuxInputMode = ModeMap[Node.FirstChild.Value];
							break;
						case "aux1assoc":
							Aux1Association = DeviceMap[Node.FirstChild.Value];
							break;
						case "aux2assoc":
							Aux2Association = DeviceMap[Node.FirstChild.Value];
							break;	
						case "aux1desc":
							Aux1Desc = Node.InnerText;
							break;	
						case "aux2desc":
							Aux2Desc = Node.InnerText;
							break;
						case "fields":
							if (!ParseGraphFields(Node)) return false;
							break;
					}
				}

			}
			catch
			{
				return false;
			}

			return true;
		}

		protected bool ParseGraphFields(XmlNode Flds)
		{
			bool bRet = false;

			try
			{
				// Create the list
				GraphParams = new List<string>();

				// Fill the list...
				foreach (XmlNode FldNode in Flds)
				{
					// An empty field element has no FirstChild, which fails the whole parse with
					// GraphParams partly filled.
					GraphParams.Add(FldNode.FirstChild.Value);
				}

				bRet = true;
			}	// try
			catch
			{
				// nothing...
			}	// catch

			return bRet;
		}

		/// <summary>
		/// Sections are written as head, mods, graph, the names LoadFromFile accepts; Doc.Save
		/// overwrites ConfigFileName and its exceptions reach the caller.
		/// </summary>
		public bool Save()
		{
			// Start settings up
			XmlDocument Doc = new XmlDocument();

			// Create declaration node
			Doc.AppendChild(Doc.CreateXmlDeclaration("1.0", "utf-8", "yes"));

			// Create root element
			XmlElement Root = Doc.CreateElement("config", FILE_SCHEMA_PATH);

			// Add namespace to it
			Root.Attributes.Append(Doc.CreateAttribute("xmlns")).Value = FILE_SCHEMA_PATH;

			// Add root to document
			Doc.AppendChild(Root);

			// Save Settings
			if (!SaveHead(Doc)) return false;

			// Save Modules
			if (!SaveModules(Doc)) return false;

			// Save Graph
			if (!SaveGraph(Doc)) return false;

			// Save the file
			Doc.Save(ConfigFileName);

			return true;
		}

		public bool SaveHead(XmlDocument Doc)
		{
			// Create the settings element
			XmlElement Settings = Doc.CreateElement("head", FILE_SCHEMA_PATH);

			// Put in constants
			if (!AddNode(Doc, Settings, "version", FILE_VERSION)) return false;

			// Put in simple data
			if (!AddNode(Doc, Settings, "description", Description)) return false;

			Doc.DocumentElement.AppendChild(Settings);

			return true;
		}

		protected bool SaveModules(XmlDocument Doc)
		{
			// Create the settings element
			XmlElement Mods = Doc.CreateElement("mods", FILE_SCHEMA_PATH);

			// Add all the known XML module nodes
			foreach (KeyValuePair<string, XmlNode> KVP in Modules)
			{
				// Each pass reparses all markup collected so far plus this module's OuterXml, so
				// copies of the nodes are added, not the nodes themselves.
				Mods.InnerXml += KVP.Value.OuterXml;
			}

			// Save it.
			Doc.DocumentElement.AppendChild(Mods);

			return true;
		}

		protected bool SaveGraph(XmlDocument Doc)
		{
			// Create the settings element
			XmlElement Graph = Doc.CreateElement("graph", FILE_SCHEMA_PATH);

			// Map aux enums
			Dictionary<AuxInputModeEnum, string> AuxMap = new Dictionary<AuxInputModeEnum,string>();
			AuxMap.Add(AuxInputModeEnum.AuxDifferential, "diff");
			AuxMap.Add(AuxInputModeEnum.AuxSingleEnded, "se");

			Dictionary<DeviceViewType, string> AuxAssoc = new Dictionary<DeviceViewType, string>();
			AuxAssoc.Add(DeviceViewType.LaserDriver, "laser");
			AuxAssoc.Add(DeviceViewType.TempController, "temp");
			AuxAssoc.Add(DeviceViewType.System, "system");

			// Add nodes
			AddNode(Doc, Graph, "cadence", Cadence.ToString("F0", CultureInfo.InvariantCulture));
			AddNode(Doc, Graph, "file", LogFileName);
			// A value missing from these maps throws KeyNotFoundException, which nothing here
			// catches; AddNode results are ignored.
			AddNode(Doc, Graph, "auxmode", AuxMap[this.AuxInputMode]);
			AddNode(Doc, Graph, "aux1assoc", AuxAssoc[this.Aux1Association]);
			AddNode(Doc, Graph, "aux2assoc", AuxAssoc[this.Aux2Association]);
			AddNode(Doc, Graph, "aux1desc", Aux1Desc);
			AddNode(Doc, Graph, "aux2desc", Aux2Desc);

			// Create the fields
			XmlElement Fields = Doc.CreateElement("fields", FILE_SCHEMA_PATH);

			// Each field
			foreach (string Str in GraphParams)
			{
				AddNode(Doc, Fields, "field", Str);
			}

			// Done?
			Graph.AppendChild(Fields);

			Doc.DocumentElement.AppendChild(Graph);

			return true;
		}

		/// <summary>
		/// Creates the element in the configuration namespace with Value as its only text; any
		/// exception is swallowed and reported as false.
		/// </summary>
		protected bool AddNode(XmlDocument Doc, XmlElement Parent, string Name, string Value)
		{
			// Default return
			bool bRet = false;

			try
			{
				// Create the child
				XmlElement Child = Doc.CreateElement(Name, FILE_SCHEMA_PATH);

				// Put in value data
				Child.AppendChild(Doc.CreateTextNode(Value));

				// Add it to the parent
				Parent.AppendChild(Child);

				// Success?
				bRet = true;
			}	// try
			catch
			{
				// nothing...
			}	// catch

			return bRet;
		}
#endregion

		// Default constructor
		public DAQConfig()
		{
			// These defaults are all keys in SaveGraph's maps, so a new configuration can be saved
			// without setting them.
			Modules = new Dictionary<string, XmlNode>();
			GraphParams = new List<string>();
			Aux1Association = DeviceViewType.System;
			Aux2Association = DeviceViewType.System;
			AuxInputMode = AuxInputModeEnum.AuxDifferential;
		}

		public string Version
		{
			// Returns the version read by the last Load, whereas SaveHead writes FILE_VERSION.
			get { return this.m_Version; }
		}
	}
}
