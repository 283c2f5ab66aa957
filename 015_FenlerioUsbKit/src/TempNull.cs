using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Xml;

namespace Fenlerio.UsbKit
{
/// <summary>
/// Dummy System Device Class.
/// </summary>
/// <remarks>
/// This device does not do anything and it does not occupy a detector board.  It
/// has no data associated with it, and thus does not show up as a render plugin.
/// Its purpose is to define a temperature "control" for instruments that cotrol
/// temperature but do not write tempearture data into spectrum.
/// </remarks>
public class TempNull : DeviceView
{

#region DeviceView Overrides

public override bool ApplyValidatedConfig()
{
	return true;
}

public override bool GetConfigDocument(out XmlElement Config)
{
	// The config is only an empty root element tagged with DeviceClass, since there are no
	// settings to save.
	XmlDocument doc = CreateXmlDocument(DeviceClass);
	Config = doc.DocumentElement;
	return true;
}

/// <summary>
/// Any input passes, because there is nothing to check.
/// </summary>
public override bool ValidateConfig(XmlNode Data)
{
	return true;
}

public override void ResetConfigToDefault()
{
}

public override bool HasDisplayChanged
{
	get { return false; }
}

public override bool LockDataDimensions
{
	get { return false; }
	set {}
}

public override KitEnum KitData
{
	protected get { return base.KitData; }
	// Assignments are ignored, so reads always return the base value.
	set {}
}

public override int SystemOrdinal
{
	get { return 99; }
}

public override DeviceViewType DeviceType
{
	get { return DeviceViewType.TempController; }
}

public override string DeviceClass
{
	get { return "http://www.soldanor.com/schema/prod/tempnull"; }
}

public override string  Description
{
	get { return ""; }
}

public override string  DisplayName
{
	get { return "(No Device)"; }
}

public override bool GetIoRequirements(ref List<LResource> Reqs)
{
	// Clearing rather than adding keeps this device from claiming any hardware resource, so it
	// never occupies a detector board.
	Reqs.Clear();
	return true;
}

public override void PostAllocInit()
{
}

public override void StartIO(ref bool Interlock)
{
}

public override Control GetControl()
{
	// A new empty panel is built on every call.
	return new TempNullCtl();
}

public override bool GetProductImage(out Image Img, ImageTypeEnum ImageType)
{
	// Returning false with a null image means there is no product picture to show.
	Img = null;
	return false;
}

#endregion

}
}
