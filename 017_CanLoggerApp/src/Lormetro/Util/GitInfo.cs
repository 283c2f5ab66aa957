namespace Lormetro.Util
{
  /// <summary>
  /// Build values written into the source as constants; the empty tags mean that marker is absent.
  /// </summary>
  public class GitInfo
  {
    // From the build machine
    public const string ShortSha = "0cb2630";    
    public const string BranchName = "HEAD";

    // Parsed out for convenience
    public const string Year = "2026";
    public const string Major = "5";
    public const string Minor = "0";
    public const string CommitCnt = "0";
 
    // These may or may not be set
    public const string RcTag = "";          // RC
    public const string DebugTag = "";       // DEBUG
    public const string DirtyTag = "";       // DIRTY
  }
}
