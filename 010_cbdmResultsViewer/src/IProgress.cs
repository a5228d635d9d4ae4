using System;
using System.ComponentModel;
using System.Windows.Forms;

using Ionic.Zip;
using SpreadsheetLight;
using TasUserPeer;

namespace cbdmResultsViewer
{
    /// <summary>
    /// Implemented by workers that report progress and signal completion.
    /// </summary>
    public interface IProgress
    {
        event EventHandler<ProgressChangedEventArgs> ProgressUpdated;
        //Event is raised when processing is finished
        event EventHandler Finished;
    }
}
