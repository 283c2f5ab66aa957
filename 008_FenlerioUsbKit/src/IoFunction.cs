/*
 * Pairs an IO function with its channel path within a device.
 */
namespace Fenlerio.UsbKit
{
	public class IoFunction
	{
		public IoFunctionEnum Function;
		public string IoPath;

		public IoFunction(IoFunctionEnum fn, string path)
		{
			this.Function = fn;
			this.IoPath = path;
		}
	}
}
