// Stand-in for the maker's controls library (EDSL.Controls): EdDialogs.EdMessageBox, imported by a caller that calls none of its members.
namespace EDSL.Controls.EdDialogs
{
    public static class EdMessageBox
    {
    }
}
