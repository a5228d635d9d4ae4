// Stand-in for the ProEssentials chart controls: the functions that redraw a chart after its data changed.
using System.Windows.Forms;

namespace Gigasoft.ProEssentials.Methods
{
    public class FunctionMethods
    {
        private readonly Control owner;
        internal FunctionMethods(Control owner) { this.owner = owner; }

        public void Reinitialize() { owner.Invalidate(); }
        public void ReinitializeResetImage() { owner.Invalidate(); }
        public void ResetImage(int width, int height) { owner.Invalidate(); }
        public void Reset() { owner.Invalidate(); }
    }
}
