// Stand-in for the report generator: its resource strings, a short plain text made from each key.
using System.Text;

namespace CYDAFEN.ReportGenerator
{
    public class ReportStrings
    {
        /// <summary>"pnlDomOverheat_LR_Kitchen" gives "LR Kitchen": the words after the first underscore.</summary>
        public string GetString(string key)
        {
            if (string.IsNullOrEmpty(key)) return "";
            int i = key.IndexOf('_');
            string text = (i >= 0 && i < key.Length - 1 ? key.Substring(i + 1) : key).Replace('_', ' ');
            StringBuilder sb = new StringBuilder();
            for (int k = 0; k < text.Length; k++)
            {
                if (k > 0 && char.IsUpper(text[k]) && char.IsLower(text[k - 1])) sb.Append(' ');
                sb.Append(text[k]);
            }
            return sb.ToString();
        }
    }
}
