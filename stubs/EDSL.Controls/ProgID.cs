// Replacement for the maker's controls library (EDSL.Controls): ProgID, the names FileAccess.Retry_ComObjectCreation creates documents by.
namespace EDSL.Controls
{
    public static class ProgID
    {
        public const string TBD = "tbd.tbd";
    }
}
