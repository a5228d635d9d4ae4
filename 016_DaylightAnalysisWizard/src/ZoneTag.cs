/*
 * Tree node for one zone tag string, split with regular expressions. TagPrefix is the text before
 * the first underscore and PartialName is everything after it. isTagGroup tests for two characters
 * and an underscore at the start; DF_OFF gives prefix DF, partial OFF, group true.
 */
using System;
using System.Text.RegularExpressions;
using EDSL.Controls.Tree;
using System.Drawing;

 
namespace DaylightAnalysisWizard {
  public class ZoneTag : Node {

    private String fullTagTextField;

    Regex tagMatcher = new Regex(@"([^_]*)", RegexOptions.IgnoreCase);
    Regex tagGroupMatcher = new Regex(@"^(.._).*", RegexOptions.IgnoreCase);
    Regex partialNameMatcher = new Regex(@"((?<=_).*)");

    public ZoneTag(String FullTagText) {
      fullTagTextField = FullTagText;
    }

    public Boolean isTagType { get {
      return tagMatcher.IsMatch(fullTagTextField);
    } }

    public Boolean isTagGroup { get {
      return tagGroupMatcher.IsMatch(fullTagTextField);
    } }

    public String TagPrefix { get {
      return tagMatcher.Match(fullTagTextField).Groups[1].Value;
    } }

    public String Name {
      get {
        return fullTagTextField;
      }
    }

    /// <summary>
    /// For A_B_C this gives B_C; a tag without an underscore gives an empty string.
    /// </summary>
    public String PartialName {
      get {
        return partialNameMatcher.Match(fullTagTextField).Groups[1].Value;
        
      }
    }

    public Image Icon { get {return Properties.Resources.tag_blue.ToBitmap();} }
  }
}
