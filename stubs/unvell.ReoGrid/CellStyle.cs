// Replacement for ReoGrid: a cell's style (text colour).
using System.Drawing;

namespace unvell.ReoGrid
{
    public class CellStyle
    {
        public Color TextColor { get; set; } = Color.Black;
    }
}
