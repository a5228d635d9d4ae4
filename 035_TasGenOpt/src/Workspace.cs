/*
 * Process-wide singleton, created when the type initializes, that the main window uses as its data
 * context and that creates one ctrlVariables2 control on the first read of Variables.
 */
using TasGenOpt.TabControls.tcScripting.tcVariables;

namespace TasGenOpt
{
    internal class Workspace
    {
        private static Workspace _this = new Workspace();
        private ctrlVariables2 _variables;

        protected Workspace()
        { 
        }

        public static Workspace Instance
        {
            get { return _this; }
        }

        public ctrlVariables2 Variables
        {
            get
            {
                if (_variables == null)
                {
                    _variables = new ctrlVariables2();
                }
                return _variables;
            }
        }

        
    }
}
