/*
 * A 2D point that also carries a lux value V and a band label TypeF, which stays null until
 * EFZGrid's banding constructor assigns it.
 */
namespace DaylightAnalysis
{
    public class EFZPoint:Point2D
    {
        private EFZZone? typeField;
        private double vField;

        public double V { get { return this.vField; } set { this.vField = value; } }
        
        
        public EFZPoint(double x, double y):base(x,y)
        {
        }

        public EFZZone? TypeF { get { return this.typeField; } set { this.typeField = value; } }
    }
}
