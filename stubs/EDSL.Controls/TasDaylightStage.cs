// Stand-in for the maker's controls library (EDSL.Controls): TasDaylightStage, the stage a host daylight calculation reports (the message's wParam).
namespace EDSL.Controls
{
    public enum TasDaylightStage
    {
        TasDaylightCompleted = 100
    }
}
