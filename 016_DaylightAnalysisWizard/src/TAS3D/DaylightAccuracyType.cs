/*
 * Daylight accuracy levels with explicit values 1 to 5, from t3dNoBounce to t3dDetailed.
 */
namespace TAS3D
{
    public enum DaylightAccuracyType
    {
        t3dNoBounce = 1,
        t3dOneBounce = 2,
        t3dPreview = 3,
        t3dFactors = 4,
        t3dDetailed = 5
    }
}
