/*
 * Wraps one Roslyn Diagnostic for a row in the compilation messages tree. It pairs the
 * diagnostic's text with a marker image taken from the scripting control's resources.
 */
using System;
using static TasGenOpt.TabControls.tcScripting.ctrlScripting;
using Microsoft.CodeAnalysis;
using System.Windows.Media;

namespace TasGenOpt.TabControls.tcScripting
{
    public class TreeViewCompilerItem
    {
        public TreeViewCompilerItem(Diagnostic d, ctrlScripting controlForResources)
        {
            this.Diagnostic = d;
            switch (d.WarningLevel)
            {
                // Roslyn gives errors warning level 0, so errors get the exception marker and
                // every other level gets the warning marker.
                case int level when level == 0:
                    this.Image = (ImageSource)controlForResources.FindResource("ExceptionMarker");
                    break;
                default:
                    this.Image = (ImageSource)controlForResources.FindResource("WarningMarker");
                    break;
            }
        }

        public Diagnostic Diagnostic { get; set; }
        public String Text { get { return this.Diagnostic?.ToString(); } }
        public ImageSource Image { get; set; }

    }
}
