using System;
using System.Windows.Forms;

namespace UsbKitExample
{
	static class Program
	{
		/// <summary>
		/// UsbKitExample [--cycles N]: with --cycles the host checks every module and closes by itself.
		/// </summary>
		[STAThread]
		static int Main(string[] args)
		{
			int Cycles = 0;
			if (args.Length == 2 && args[0] == "--cycles") int.TryParse(args[1], out Cycles);
			Application.EnableVisualStyles();
			KitForm Form = new KitForm(Cycles);
			Application.Run(Form);
			return Form.ExitCode;
		}
	}
}
