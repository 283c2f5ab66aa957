/*
 * Builds diagnostic text. One helper lists the groups and captures of a regular-expression match,
 * and the other lists every assembly loaded in the current application domain, one per line.
 */
using System;
using System.Reflection;
using System.Text.RegularExpressions;

namespace Lormetro.Util
{
  public class LormetroDebug
  {
    public LormetroDebug()
    {

    }

    #region for debug
    //
    // Helper function used in Regular expressions tests.
    //
    public static string PrintRegexMatches(Match m)
    {
      CaptureCollection capColl;
      GroupCollection grpColl = m.Groups;
      string sMessage = "";
      // The parts are joined with no separators, so counts and captured text run together in one
      // string.
      sMessage += "Captured groups = " + grpColl.Count;
      for (int i = 0; i < grpColl.Count; i++)
      {
        capColl = grpColl[i].Captures;
        int iCount = capColl.Count;
        sMessage += "Captures count = " + iCount;
        for (int j = 0; j < iCount; j++)
        {
          sMessage += capColl[j]?.ToString() + "   Starts at character " + capColl[j].Index;
        }
      }
      return sMessage;
    }

    public static string printLoadedAssemblies()
    {
      string temp = "";
      foreach (Assembly a in AppDomain.CurrentDomain.GetAssemblies())
      {
        temp += "Loaded: " + a.FullName + "\n";
      }
      return temp;
    }
    #endregion for debug

  }
}
