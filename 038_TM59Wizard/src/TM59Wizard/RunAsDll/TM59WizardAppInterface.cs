/*
 * Declares the COM-visible entry points: SetPointer hands over a TBDDocument and a path, and
 * RunTM59Wizard starts the wizard.
 */
using System;
using TBD;
using TM59Wizard.RunAsDll;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using TM59Wizard;

namespace TM59Wizard.RunAsDll
{
    [Guid("0D102CC8-729B-4b9f-9913-565CE24B8663")]
    public interface TM59WizardAppInterface
    {
        [DispId(1)]
        void SetPointer(TBDDocument doc, string path);

        [DispId(2)]
        void RunTM59Wizard();
    }
}
