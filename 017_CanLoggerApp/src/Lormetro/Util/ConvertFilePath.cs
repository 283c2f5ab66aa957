using System;
using System.Collections.Generic;
using System.IO;

namespace Lormetro.Util
{
  public static class ConvertFilePath
  {
    // Link folders in windows environment with windows environment variables.
    static readonly Dictionary<string, string> WindowsEnvironmentVariables = new Dictionary<string, string>
    {
      { @":\Users\Public\", "%PUBLIC%\\" },
      { @":\Users\" + Environment.UserName +@"\", "%USERPROFILE%\\" },
      { @":\ProgramData\", "%ALLUSERSPROFILE%\\" },
    };

    /// <summary>
    /// Converts a relative path to an absolute one, if neccecary.
    /// </summary>
    /// <param name="filePath">relative filepath</param>
    /// <param name="projectPath">absolute path to caller.</param>
    /// <returns>absolute filepath</returns>
    public static string FilePathToAbsolute(string filePath, string projectPath)
    {
      // Empty strings pass through unchanged; null throws further down.
      if (filePath == string.Empty || projectPath == string.Empty)
        return filePath;

      // Is it a windows environment variable.
      if (filePath[0] == '%')
        return Environment.ExpandEnvironmentVariables(filePath);

      // Is it a CANtrace project relative path
      if (filePath.ToString() == ".")
      {
        string projectFolder = Path.GetDirectoryName(projectPath);
        return filePath.Remove(0, 1).Insert(0, projectFolder);
      }
      // Only the leading '.' is replaced, so ".\data\x.dbc" becomes the project folder followed by
      // "\data\x.dbc".
      if (filePath.StartsWith(@".\", StringComparison.Ordinal) || filePath.StartsWith("./", StringComparison.Ordinal))
      {
        string projectFolder = Path.GetDirectoryName(projectPath);
        return filePath.Remove(0, 1).Insert(0, projectFolder);
      }

      // Return unchanged path
      return filePath;
    }

    /// <summary>
    /// Converts an absolute path to a relative one, if neccecary.
    /// </summary>
    /// <param name="filePath">absolute filepath</param>
    /// <param name="projectPath">path to caller.</param>
    /// <returns>string containing relative path</returns>
    public static string FilePathToRelative(string filePath, string projectPath)
    {
      if (filePath == string.Empty || projectPath == string.Empty)
        return filePath; // Do not convert empty paths.

      // CANtrace project relative path
      string projectFolder = Path.GetDirectoryName(projectPath);
      // The project folder is matched only as the leading folder of the path, which is replaced
      // by "."; it is checked before the environment variables, so the project-relative form wins.
      if (filePath == projectFolder || filePath.StartsWith(projectFolder + @"\", StringComparison.Ordinal) || filePath.StartsWith(projectFolder + "/", StringComparison.Ordinal))
      {
        return "." + filePath.Substring(projectFolder.Length);
      }

      // Relative path to windows environment variables
      foreach (KeyValuePair<string, string> var in WindowsEnvironmentVariables)
      {
        if(filePath.Contains(var.Key))
        {
          // Substring(1) drops the drive letter left before the variable: "C:\Users\Public\a"
          // gives "%PUBLIC%\a".
          return filePath.Replace(var.Key, var.Value).Substring(1);
        }
      }

      // Return unchanged path
      return filePath;
    }
  }
}
