using Lormetro.Util;

namespace CanLoggerApp
{
    /// <summary>
    /// The program's version as written into project files: major.minor.commits of the build.
    /// </summary>
    public static class CANtraceInfo
    {
        public static string GetVersion()
        {
            return GitInfo.Major + "." + GitInfo.Minor + "." + GitInfo.CommitCnt;
        }
    }
}
