/*
 * Declares the kernel32 GetNativeSystemInfo import with a sequentially laid-out SYSTEM_INFO
 * struct. Its field order and widths must match the native structure so the call fills it
 * correctly. The file also holds the architecture codes that SysInfo compares against.
 */
using System;
using System.Runtime.InteropServices;

namespace Lormetro.Util
{
  public class SysWrapper
  {
    public enum Platform
    {
      X86,
      X64,
      IA64,
      Unknown
    };


    [StructLayout(LayoutKind.Sequential)]
    [CLSCompliant(false)]
    public struct SYSTEM_INFO
    {
      public ushort wProcessorArchitecture;
      public ushort wReserved;
      public uint dwPageSize;
      public IntPtr lpMinimumApplicationAddress;
      public IntPtr lpMaximumApplicationAddress;
      public UIntPtr dwActiveProcessorMask;
      public uint dwNumberOfProcessors;
      public uint dwProcessorType;
      public uint dwAllocationGranularity;
      public ushort wProcessorLevel;
      public ushort wProcessorRevision;
    };

    /// <summary>
    /// These codes are compared with wProcessorArchitecture: SysInfo maps INTEL to 32-bit, and IA64
    /// and AMD64 to 64-bit.
    /// </summary>
    internal const ushort PROCESSOR_ARCHITECTURE_INTEL = 0;
    internal const ushort PROCESSOR_ARCHITECTURE_IA64 = 6;
    internal const ushort PROCESSOR_ARCHITECTURE_AMD64 = 9;
    internal const ushort PROCESSOR_ARCHITECTURE_UNKNOWN = 0xFFFF;


    [System.CLSCompliant(false)]
    [DllImport("kernel32.dll")]
    public static extern void GetNativeSystemInfo(ref SYSTEM_INFO lpSystemInfo);
  }
}
