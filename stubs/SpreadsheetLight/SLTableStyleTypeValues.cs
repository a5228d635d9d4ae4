// Replacement for SpreadsheetLight: SLTableStyleTypeValues, the built-in table styles callers pick.
namespace SpreadsheetLight
{
    public enum SLTableStyleTypeValues
    {
        Light21
    }
}
