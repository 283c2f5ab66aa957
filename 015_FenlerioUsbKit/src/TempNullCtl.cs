using System.Windows.Forms;

namespace Fenlerio.UsbKit
{
	/// <summary>
	/// The empty panel of the "(No Device)" slot: nothing to set and nothing to monitor.
	/// </summary>
	public class TempNullCtl : UserControl
	{
		public TempNullCtl()
		{
			this.Name = "TempNullCtl";
			this.Margin = new Padding(0);
			this.Size = new System.Drawing.Size(DeviceView.CONTROL_WIDTH, DeviceView.CONTROL_HEIGHT);
		}
	}
}
