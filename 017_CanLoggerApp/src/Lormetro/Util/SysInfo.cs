/*
 * Turns the Environment.OSVersion numbers into a Windows name and asks GetNativeSystemInfo through
 * SysWrapper for the processor architecture. FormatWindowsVersion then joins the name, service
 * pack and bitness into one display string.
 */
using System;

namespace Lormetro.Util
{
  public class SysInfo
  {
    public static string WindowsVersion()
    {
      string osName = null;
      OperatingSystem osInfo = Environment.OSVersion;
      
      // A major of 5 with a minor other than 1 or 2 leaves osName null, which appears as an empty
      // name in the result.
      if (osInfo.Version.Major == 5)
      {
        if (osInfo.Version.Minor == 1)
        {
          osName = "Windows XP";
        }
        else if (osInfo.Version.Minor == 2)
        {
          osName = "Windows XP 64-Bit Edition";
        }
      }
      else if (osInfo.Version.Major == 6)
      {
        switch (osInfo.Version.Minor)
        {
          case 0:
            osName = "Windows Vista";
            break;
          case 1:
            osName = "Windows 7";
            break;
          case 2:
            osName = "Windows 8";
            break;
          case 3:
            osName = "Windows 8.1";
            break;
          default:
            osName = "Unsupported OS";
            break;
        }
      }
      else if (osInfo.Version.Major == 10)
      {
        if (osInfo.Version.Minor == 0)
        {
          // Windows 10 and 11 both report version 10.0, so the build number tells them apart:
          // build 19045 gives Windows 10, and 22000 or higher gives Windows 11.
          if (osInfo.Version.Build < 22000)
          {
            osName = "Windows 10";
          }
          else
          {
            osName = "Windows 11";
          }
        }
        else
        {
          osName = "Unsupported OS";
        }
      }
      else
      {
        osName = "Unsupported OS";
      }

      string servicePack = osInfo.ServicePack.ToString();
      SysWrapper.SYSTEM_INFO sysInfo = new SysWrapper.SYSTEM_INFO();
      // The native call fills the struct by reference and reports the machine's architecture, so a
      // 32-bit process on a 64-bit system still yields "64-bit".
      SysWrapper.GetNativeSystemInfo(ref sysInfo);

      // Any architecture not handled below leaves a single space as the bitness text.
      string is64bit = " ";

      switch (sysInfo.wProcessorArchitecture)
      {
        case SysWrapper.PROCESSOR_ARCHITECTURE_AMD64:
          {
            is64bit = "64-bit";
            break;
          }
        case SysWrapper.PROCESSOR_ARCHITECTURE_IA64:
          {
            is64bit = "64-bit";
            break;
          }        
        case SysWrapper.PROCESSOR_ARCHITECTURE_INTEL:
          is64bit = "32-bit";
          break;
      };

      return FormatWindowsVersion(osName, servicePack, is64bit);
    }

    public static string FormatWindowsVersion(string osName, string servicePack, string osBits)
    {
      string os = "";
      if (servicePack.Length == 0)
      {
        os = osName + ", " + osBits;
      }
      else
      {
        os = osName + " " + servicePack + ", " + osBits;
      }
      return os;
    }

  }
}
