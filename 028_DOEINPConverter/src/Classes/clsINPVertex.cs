/*
 * Named plan point; AddCoord sets X and Y together, replacing any earlier values.
 */
namespace DOE_INP_Converter.Classes
{
    public class clsINPVertex
    {
        public string Name { get; set; }
        public float X { get; set; }
        public float Y { get; set; }

        public void AddCoord(float newX, float newY)
        {
            X = newX;
            Y = newY;
        }
    }
}
