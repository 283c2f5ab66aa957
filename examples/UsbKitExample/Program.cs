/*
 * Starts the message loop with KitForm as the main window.
 */
using System;
using System.Windows.Forms;

namespace UsbKitExample
{
	static class Program
	{
		[STAThread]
		static void Main()
		{
			Application.EnableVisualStyles();
			Application.Run(new KitForm());
		}
	}
}
