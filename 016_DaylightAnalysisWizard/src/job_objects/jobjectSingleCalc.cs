/*
 * Wraps one daylight analysis run as a job. start() subscribes to the document's DaylightEvent and
 * then starts the analysis; the handler maps progress, completion and error events onto the job's
 * progress, status and finished and error flags, unsubscribing on completion or error.
 */
using DaylightAnalysis;
using DaylightAnalysis.EventArgs;
using System;
using System.Windows.Forms;

namespace DaylightAnalysisWizard.job_objects
{
    internal class jobjectSingleCalc : jobject
    {
        #region Constructors

        public jobjectSingleCalc(T3DDocument document, DaylightCalculationSettings settings)
        {
            t3dDocumentField = document;
            settingsField = settings;
        }

        #endregion

        #region Methods

        public override void start()
        {
            // The handler is subscribed before the analysis starts, so an event raised straight
            // away is still caught.
            t3dDocumentField.DaylightEvent += DaylightEventHandler;
            t3dDocumentField.startDaylightAnalysis(settingsField, true);
            startTimeField = DateTime.Now;
            isStartedField = true;
        }

        private void DaylightEventHandler(object sender, DaylightEventArgs e)
        {
            if (e.EventType == DaylightEventType.ProgressReport && !IsFinished)
            {
                progressField = e.value;
                statusField = "Simulating...";
            }

            // The !IsError check keeps a Complete arriving after an Error from replacing the error
            // status with "Finished.".
            if (e.EventType == DaylightEventType.Complete && !IsError)
            {
                progressField = 100;
                statusField = "Finished.";
                t3dDocumentField.DaylightEvent -= DaylightEventHandler;
                isFinishedField = true;
                endTimeField = DateTime.Now;
                RaiseJobFinishedEvent();
            }

            if (e.EventType == DaylightEventType.Error)
            {
                statusField = "Error: " + e.value + " "  + e.message;
                t3dDocumentField.DaylightEvent -= DaylightEventHandler;
                isFinishedField = true;
                isErrorField = true;
                RaiseJobFinishedEvent();
            }
            // Raised for every event received, including types none of the branches handle.
            RaisePropertyChangedEvent();
        }

        #endregion
    }
}
