/*
 * Three graph modes named Single, DiffSum and DiffReduction, with no behaviour attached.
 */
using System;
using System.Windows.Forms;

namespace DaylightAnalysisWizard
{
    public enum GraphType
    {
        Single,
        DiffSum,
        DiffReduction
    }
}
