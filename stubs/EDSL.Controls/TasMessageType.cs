// Stand-in for the maker's controls library (EDSL.Controls): TasMessageType, the kind of a host progress message (the message's wParam; no name is used by the callers).
namespace EDSL.Controls
{
    public enum TasMessageType
    {
    }
}
