using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using Xunit;

namespace UsbKit.Tests
{
	public class ExampleTests
	{
		[Fact]
		public void ExampleHostLoadsEveryModuleShowsItsControlAndReloadsItsUcf()
		{
			string Exe = typeof(ExampleTests).Assembly.GetCustomAttributes<AssemblyMetadataAttribute>()
				.First(A => A.Key == "UsbKitExample").Value;
			bool OnMono = Type.GetType("Mono.Runtime") != null;
			ProcessStartInfo Info = new ProcessStartInfo(OnMono ? "mono" : Exe,
				(OnMono ? "\"" + Exe + "\" " : "") + "--cycles 3");
			Info.WorkingDirectory = Path.GetDirectoryName(Exe);
			Info.UseShellExecute = false;
			Info.RedirectStandardOutput = true;
			using (Process Host = Process.Start(Info))
			{
				string Output = Host.StandardOutput.ReadToEnd();
				Assert.True(Host.WaitForExit(60000));
				Assert.Equal(0, Host.ExitCode);
				Assert.Equal(10, Output.Split('\n').Count(L => L.Contains("control shown: True")));
				Assert.Contains("10 modules; .ucf saved: True, loaded: True", Output);
			}
		}
	}
}
