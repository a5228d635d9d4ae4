/*
 * Defines a two-value choice, Ammend or Discard.
 */
using System.Security.Cryptography;
using System.Windows.Forms;

namespace cbdmResultsViewer
{
    public enum UserChoise
    {
        Ammend,
        Discard
    }
}
