using System;
using System.Text.RegularExpressions;
using System.Globalization;

namespace Lormetro.Util
{
  /// <summary>
  /// Parses a four-number version with up to four dash-separated tags, and formats it for display.
  /// </summary>
  public class Version
  {
    #region private members
    private string _version;
    private int _major;
    private int _minor;
    private int _commits;
    private string _rc;
    private string _debug;
    private string _sha;
    private string _dirty;
    #endregion private members

    #region properties
    public bool IsDebug
    {
      get
      {
        // Any tag starting with "debug", such as "debug123", stored in _debug counts as debug.
        return _debug.StartsWith("debug");
      }
    }
    #endregion properties

    #region public methods
    // Split a version string into the requested pieces.
    // XX.X.XX.XXX is the base version number and is parsed into the major, minor, and commits fields.
    // A 1-6 character hex string is the Git short SHA value and is stored in the sha field.
    // Additional git describe fields may include
    // RCXX - stored in the rc field
    // debugXXXXXXXXXXXXXXXXXXX where Xs are random numbers - stored in the debug field
    // dirty - stored in the dirty field
    public Version(string version)
    {
      _version = version;

      // Split out the pieces of the version string
      Regex regex = new Regex(@"\A(\d+)\.(\d+)\.(\d+)\.(\d+)(?:-([^-]+))?(?:-([^-]+))?(?:-([^-]+))?(?:-([^-]+))?\Z");
      Match m = regex.Match(_version);
      GroupCollection g = m.Groups;

      // Something wrong with the match
      if (!m.Success)
      {
        // A string that does not match throws rather than leaving fields unset.
        throw new FormatException("Version not formatted correctly: " + _version);
      }

      // Get the base version number
      // 0 = How whole version match start.
      // 1-4 = XX.X.X.XXX   
      // 5-8 = Additional fields in any order. 
      int[] t = new int[4];
      for (int x = 0; x < 4; x++)
      {
        // The fourth number is parsed, so an int overflow still throws, but it is never stored.
        t[x] = Convert.ToInt32(g[x + 1].Captures[0].ToString());
      }
      _major = t[0];
      _minor = t[1];
      _commits = t[2];

      // Set to default if not present
      _rc = "";
      _debug = "";
      _sha = "";
      _dirty = "";

      // extract the optional stuff if it's present
      for (int x = 5; x <= 8; x++)
      {
        if (g[x].Captures.Count <= 0)
        {
          // Setting x past the loop bound ends the loop at the first missing group, because groups
          // fill in order.
          x = 9;			// more than enough
          continue;
        }
        if (g[x].Captures[0].ToString().StartsWith("RC"))
        {
          _rc = g[x].Captures[0].ToString();
          continue;
        }
        if (g[x].Captures[0].ToString().StartsWith("debug"))
        {
          _debug = g[x].Captures[0].ToString();
          continue;
        }
        if (g[x].Captures[0].ToString().StartsWith("dirty"))
        {
          _dirty = g[x].Captures[0].ToString();
          continue;
        }

        // If anything left it's a hash. Just make sure it converts right.
        Int32.Parse(g[x].Captures[0].ToString(), NumberStyles.HexNumber);
        _sha = g[x].Captures[0].ToString();
      }

    }

    /// <summary>
    /// Example: major 5, minor 0, commits 3, sha abc, rc RC1, dirty gives "5.0.3\nrevision abc
    /// (RC1, dirty)"; commits of 0 are left out.
    /// </summary>
    public string getFormatted()
    {
      // Basic version string
      string ret = _major.ToString() + "." + _minor.ToString();

      bool bparen = false;
      // bstart puts the comma only between tags, never before the first one.
      bool bstart = true;

      // Append the commits since last tag (if any)
      if (_commits > 0)
      {
        ret += "." + _commits.ToString();
      }

      // Are we on a <sha> <describe> tag?
      ret += "\nrevision " + _sha;

      // Special "tags" enclosed in parens
      if ((_rc.Length > 0) || (_debug.Length > 0) || (_dirty.Length > 0))
      {
        bparen = true;
        ret += " (";
      }

      // RC
      if (_rc.Length > 0)
      {
        if (!bstart)
          ret += ", ";
        bstart = false;
        ret += _rc;
      }

      // DEBUG
      if (_debug.Length > 0)
      {
        if (!bstart)
          ret += ", ";
        bstart = false;
        ret += _debug;
      }

      if (_dirty.Length > 0)
      {
        if (!bstart)
          ret += ", ";
        bstart = false;
        ret += _dirty;
      }
      if (bparen)
        ret += ")";

      return ret;
    }

    #endregion public methods
  }
}
