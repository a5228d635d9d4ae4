/*
 * Runs an APSH daylight calculation on a T3D document as a wizard job and tracks it through the
 * document's daylight events. The start method needs a weather year from WizardIO; without one the
 * job fails at once and raises the job-finished event. Otherwise the calculation runs
 * asynchronously and reports progress, completion or error to DaylightEventHandler, which updates
 * progress and status, detaches itself on completion or error, marks the job finished and raises
 * the job-finished event. Both start and every handled event raise a property-changed event.
 */
using DaylightAnalysis;
using DaylightAnalysis.EventArgs;
using System;

namespace DaylightAnalysisWizard.job_objects
{
    class jobjectAPSH : jobject
    {


        public jobjectAPSH(T3DDocument document, DaylightCalculationSettings settings)
        {
            t3dDocumentField = document;
            settingsField = settings;
        }

        //Do things.
        public override void start()
        {
            startTimeField = DateTime.Now;
            isStartedField = true;

            // Removed first so a second start does not send each event twice; removed again when the job finishes.
            t3dDocumentField.DaylightEvent -= DaylightEventHandler;
            t3dDocumentField.DaylightEvent += DaylightEventHandler;



            if (WizardIO.get().WeatherYear != null)
            {
                statusField = "Simulating...";
                // The call is asynchronous, so the outcome reaches this job only through
                // DaylightEvent.
                t3dDocumentField.doAPSHcalcAsync(WizardIO.get().WeatherYear, new CIMO(), settingsField);
            }

            else
            {
                statusField = "Failed: No weather set.";
                t3dDocumentField.DaylightEvent -= DaylightEventHandler;
                progressField = 0;
                isFinishedField = true;
                isErrorField = true;
                RaiseJobFinishedEvent();

            }
            RaisePropertyChangedEvent();

        }

        private void DaylightEventHandler(object sender, DaylightEventArgs e)
        {

            

            // Progress reports that arrive after the job has finished are ignored, so a late
            // report cannot lower the progress.
            if (e.EventType == DaylightEventType.ProgressReport && !IsFinished)
            {
                progressField = e.value;
                statusField = "Simulating";
            }

            // Completion is ignored once the job is in error, so an error status is not
            // overwritten by "Finished."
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
                // Errors finish the job as well, and the handler is removed as on completion.
                statusField = "Error: " + e.value + " " + e.message;
                t3dDocumentField.DaylightEvent -= DaylightEventHandler;
                isFinishedField = true;
                isErrorField = true;

                RaiseJobFinishedEvent();
            }

            RaisePropertyChangedEvent();
        }
    }
}
