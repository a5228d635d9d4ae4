/*
 * Lets a tab control name the tab it belongs to and attach itself to a TasFileManager.
 */
using TasGenComm.TasFiles;

namespace TasGenOpt.TabControls.tcTasFiles
{
    interface iTabCtrl
    {
        string AssociatedTabName();
        void LinkToTasFileManager(TasFileManager m);
    }
}
