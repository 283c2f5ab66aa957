using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Fenlerio.UsbKit;
using System.Xml;

namespace Fenlerio.UsbKit
{
	/// <summary>
	/// Base class for device plug-ins. Every member that throws must be overridden by the subclass
	/// that GetModules loads.
	/// </summary>
	public class DeviceView
	{
		// View display constants
		public const int INVALID_SYSTEM_ORDINAL = 99;
		public const int CONTROL_WIDTH = 507;
		public const int CONTROL_HEIGHT = 328;

		protected KitEnum m_KitData;

#region Properties
		/// <summary>
		/// Reference to Kit (device list / sensors etc)
		/// </summary>
		public virtual KitEnum KitData
		{
			protected get { return m_KitData; }
			set { m_KitData = value; }
		}

		public virtual string DisplayName
		{
			get { throw new Exception("DisplayName was not overridden."); }
		}

		public virtual string Description
		{
			get { throw new Exception("Description was not overridden."); }
		}

		public virtual DeviceViewType DeviceType
		{
			get { throw new Exception("DeviceType was not overridden."); }
		}

		public virtual string DeviceClass
		{
			get { throw new Exception("DeviceClass was not overridden."); }
		}

		public virtual int SystemOrdinal
		{
			get { throw new Exception("SystemOrdinal was not overridden."); }
		}

		public virtual bool HasDisplayChanged
		{
			get { throw new Exception("HasDisplayChanged was not overridden."); }
		}

		/// <summary>
		/// Lock data dimensions to the original dimensions
		/// </summary>
		public virtual bool LockDataDimensions
		{
			// These messages name the wrong accessor: the getter's text says write and the
			// setter's says read.
			get { throw new Exception("LockDataDimensions (write) was not overridden."); }
			set { throw new Exception("LockDataDimensions (read) was not overridden."); }
		}
#endregion

#region XML COPY
		/// <summary>
		/// Builds a document whose root is "device" with a default namespace, matching the module
		/// elements that DAQConfig.ParseModules accepts.
		/// </summary>
		protected XmlDocument CreateXmlDocument(string ns)
		{
			XmlDocument retDoc = CreateXmlDocument();

			// Root element
			retDoc.AppendChild(retDoc.CreateElement("device", ns));

			// Add namespace attr
			retDoc.DocumentElement.Attributes.Append(retDoc.CreateAttribute("xmlns")).Value = ns;

			return retDoc;
		}

		protected XmlDocument CreateXmlDocument()
		{
			XmlDocument retDoc = new XmlDocument();

			// Create declaration node
			retDoc.AppendChild(retDoc.CreateXmlDeclaration("1.0", "utf-8", "yes"));

			return retDoc;
		}

		protected XmlElement AddXmlNode(XmlDocument Doc, string EltName, string EltValue)
		{
			// Create the element
			XmlElement retElt = Doc.CreateElement(EltName, Doc.DocumentElement.NamespaceURI);

			// Set the value
			retElt.InnerText = EltValue;

			// Return it
			return retElt;
		}
#endregion
#region Public Methods
		/// <summary>
		/// Get IO resources required to operate this view
		/// </summary>
		/// <param name="Reqs">Receives the IO resources needed.</param>
		/// <returns>Success value.</returns>
		public virtual bool GetIoRequirements(ref List<LResource> Reqs)
		{
			throw new Exception("GetIoRequirements was not overridden.");
		}

		public virtual System.Windows.Forms.Control GetControl()
		{
			throw new Exception("GetControl was not overridden.");
		}

		/// <summary>
		/// Left empty on purpose so subclasses need not override it.
		/// </summary>
		public virtual void PreCloseControl()
		{
		}

		/// <summary>
		/// Begin IO
		/// </summary>
		/// <param name="Interlock">Backdoor controlling IO state (set if forced)</param>
		public virtual void StartIO(ref bool Interlock)
		{
			throw new Exception("StartIO was not overridden.");
		}

		/// <summary>
		/// Setup the display data (like setting the label next to its associated control to a certain
		/// value)
		/// </summary>
		public virtual void PostAllocInit()
		{
			throw new Exception("PostAllocInit was not overridden.");
		}

		/// <summary>
		/// Validate configuration data.
		/// </summary>
		/// <param name="Data"></param>
		/// <returns></returns>
		public virtual bool ValidateConfig(XmlNode Data)
		{
			throw new Exception("ValidateConfig was not overridden.");
		}

		/// <summary>
		/// Resets the TEC, Laser, or System configuration back to factory specified defaults.
		/// </summary>
		/// <remarks>You must call ApplyValidatedConfig() before this will have any effect.</remarks>
		public virtual void ResetConfigToDefault()
		{
			throw new Exception("ResetConfigToDefault was not overridden.");
		}

		/// <summary>
		/// Updates the configuration 
		/// </summary>
		/// <returns>Indicates returns final disposition of settings application</returns>
		public virtual bool ApplyValidatedConfig()
		{
			throw new Exception("ApplyValidatedConfig was not overridden.");
		}

		/// <summary>
		/// Get a configuration object which represents the current device configuration
		/// within this view.  This configuration will be saved.
		/// </summary>
		/// <param name="Config">Out variable which receives a reference to the internal configuration document.</param>
		/// <returns></returns>
		/// <remarks>The document must contain a root node, and documents namespace will be added automatically
		/// when the document is saved.</remarks>
		public virtual bool GetConfigDocument(out XmlElement Config)
		{
			throw new Exception("GetConfigDocument was not overridden.");
		}

		/// <summary>
		/// Gets a representative image for the device type that subclassed this DeviceView.
		/// </summary>
		/// <param name="Img">The out parameter in which to store the reference to the image
		/// (or null if no image is available).</param>
		/// <param name="ImageType">The type of image to grab.</param>
		/// <returns>True if Img is valid and contains an image.  False if Img is not valid.</returns>
		public virtual bool GetProductImage(out System.Drawing.Image Img, ImageTypeEnum ImageType)
		{
			throw new Exception("GetProductImage was not overridden.");
		}
#endregion
		public DeviceView()
		{
		}
	}
}
