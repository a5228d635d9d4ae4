using System.Collections.Generic;
using TM59Wizard.Panels;

namespace TM59Wizard.Data
{
    /// <summary>
    /// Shared state for one run of the wizard. The simulation counters must be reset before a new
    /// batch is queued, otherwise the next run starts part-way through the list.
    /// </summary>
    public static class DataStorage
    {
        #region Public Class Variables
        public static pnlOptionsArgs optionsArgs = null;
        public static HelperGALDAVIA galdaviaData = null;
        public static List<HelperTBD> simulateList = new List<HelperTBD>();       // All TBD files that exist to be simulated
        /// <summary>
        /// Read as an index into simulateList. It is only increased once a simulation has been
        /// started, so it equals the number started so far.
        /// </summary>
        public static int simulationNumber = 0;             // Which simulation hasn't started yet
        public static int simulationsComplete = 0;          // How many simulations have finished
        public static bool anySimError = false;             // Have any of the simulations returned an error?
        public static List<HelperTBD> failedSimList = new List<HelperTBD>();    // A list of all TBD files whose simulations returned an error
        public static bool alreadyRun = false;              // Has the TBD file has previously been through the TM59 Wizard?
        #endregion
    }
}
