/*
 * Runs the document's asynchronous VSC calculation as a job, tracked through DaylightEvent.
 * Progress reports update progress until the job is finished, Complete sets 100 and finishes, and
 * Error records the message and sets the error flag; both ending branches unsubscribe.
 */
using DaylightAnalysis;
using DaylightAnalysis.EventArgs;
using System;
using System.Windows.Forms;

namespace DaylightAnalysisWizard.job_objects
{
    internal class jobjectVSCCalc : jobject
    {
        #region Constructors

        public jobjectVSCCalc(T3DDocument tDoc, DaylightCalculationSettings vscSettings)
        {
            t3dDocumentField = tDoc;
            settingsField = vscSettings;
        }

        #endregion

        #region Methods

        public override void start()
        {
            // State is set and the handler subscribed before the asynchronous call starts, so
            // early events reach the handler.
            isStartedField = true;
            startTimeField = DateTime.Now;
            t3dDocumentField.DaylightEvent += DaylightEventHandler;
            t3dDocumentField.DoVSCCalculationAsync(settingsField);
        }

        private void DaylightEventHandler(object sender, DaylightEventArgs e)
        {
            if (e.EventType == DaylightEventType.ProgressReport && !IsFinished)
            {
                progressField = e.value;
                statusField = "Simulating";
            }

            // Complete is handled without checking IsError; after it the handler is removed and
            // later events are not seen.
            if (e.EventType == DaylightEventType.Complete)
            {
                progressField = 100.0;
                statusField = "Finished.";
                t3dDocumentField.DaylightEvent -= DaylightEventHandler;
                isFinishedField = true;
                endTimeField = DateTime.Now;
                RaiseJobFinishedEvent();
            }

            if (e.EventType == DaylightEventType.Error)
            {
                statusField = "Error: " + e.value + " " + e.message;
                t3dDocumentField.DaylightEvent -= DaylightEventHandler;
                isFinishedField = true;
                isErrorField = true;
                RaiseJobFinishedEvent();
            }

            // Raised after every event, whatever its type.
            RaisePropertyChangedEvent();
        }

        #endregion
    }
}
