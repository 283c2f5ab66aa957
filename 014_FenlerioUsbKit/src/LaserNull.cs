/*
 * Implements a DeviceView that does nothing. Configuration checks always succeed, the
 * configuration is a bare XML document created for DeviceClass, no IO resources are requested, and
 * the init and IO hooks are empty.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace Fenlerio.UsbKit
{
	/// <summary>
	/// <see cref="LaserNull"/> is a null device. Bound to physical port address #99,
	/// it doesn't own any buffers and allocates no IO-reqs.
	/// </summary>
	public class LaserNull : DeviceView
	{
		#region Public properties/methods

		override public bool ApplyValidatedConfig()
		{
			return true;
		}

		override public bool GetConfigDocument(out System.Xml.XmlElement Config)
		{
			// The new document's root element is returned as the configuration, with nothing added
			// to it.
			System.Xml.XmlDocument Doc = CreateXmlDocument(this.DeviceClass);
			Config = Doc.DocumentElement;
			return true;
		}

		override public bool ValidateConfig (System.Xml.XmlNode Data)
		{
			return true;
		}

		override public void ResetConfigToDefault()
		{
		}

		#endregion

		#region Public Device view properties

		override public bool HasDisplayChanged
		{
			get{return false;}
		}

		override public bool LockDataDimensions
		{
			get{return false;}
			set{}
		}

		override public KitEnum KitData
		{
			// Reads fall through to the base value, while the empty setter discards every
			// assignment.
			protected get{return base.KitData;}
			set{}
		}

		override public int SystemOrdinal
		{
			get{return 99;}
		}

		#endregion

		#region Public device info properties

		override public DeviceViewType DeviceType
		{
			get{return DeviceViewType.LaserDriver;}
		}

		override public string DeviceClass
		{
			get{return "http://www.devicemaker.example/schema/prod/lasernull";}
		}

		override public string Description
		{
			get{return "";}
		}

		override public string DisplayName
		{
			get{return "(No Device)";}
		}

		#endregion

		#region Public Device methods

		override public bool GetIoRequirements (ref List<LResource> Reqs)
		{
			// The caller's list is emptied in place, so any entries it held are dropped and no
			// resources are requested.
			Reqs.Clear();
			return true;
		}

		override public void PostAllocInit()
		{
		}
		
		override public void StartIO (ref bool Interlock)
		{
		}

		override public Control GetControl()
		{
			// A new control is built on each call and nothing is cached.
			return new LaserNullCtl();
		}

		override public bool GetProductImage(out System.Drawing.Image Img, ImageTypeEnum ImageType)
		{
			// Img is always null here, so callers must check the false result before using it.
			Img = null;
			return false;
		}

		#endregion
	}
}
