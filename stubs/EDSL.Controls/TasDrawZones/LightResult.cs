// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.LightResult, one grid point of a light result (position, value, grid spacing).
namespace EDSL.Controls.TasDrawZones
{
    public class LightResult
    {
        public LightResult(float x, float y, float v, float gridSize)
        {
            X = x; Y = y; V = v; GridSize = gridSize;
        }

        public float X { get; }
        public float Y { get; }
        public float V { get; }
        public float GridSize { get; }
    }
}
