using System.Windows.Forms;
using DaylightAnalysis;
using DaylightAnalysisResults.data;

namespace DaylightAnalysisResults.ctrls
{
    /// <summary>
    /// Base class for database user controls - handles the population of the base 
    /// control (calculation summary)
    /// </summary>
    public partial class ctrlBase : UserControl
    {
        /// <summary>
        /// The zone that the controls are loaded for
        /// </summary>
        public ZoneData AssociatedZoneData;

        /// <summary>
        /// Constructor
        /// </summary>
        public ctrlBase()
        {
            // Derived controls call their own InitializeComponent; this one only sets up the font
            // scaling for the base.
            InitializeComponent();
        }

        /// <summary>
        /// Called when the page is loaded - usually only once per control.
        /// </summary>
        public virtual void pageActivated()
        {

        }

        /// <summary>
        /// Called when the document switches selected zone - generally clears graphs and resets
        /// them so that they are ready to re-render
        /// </summary>
        public virtual void pageDeactivated()
        {

        }
        
    }
}
