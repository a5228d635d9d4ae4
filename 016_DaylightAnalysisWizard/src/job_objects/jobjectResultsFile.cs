/*
 * Saves the analysis results as a wizard job. It takes DAResultDocument.data, lets
 * ResultsExtraction populate it from WizardIO, and saves it to the configured results path.
 * Extraction progress is relayed by ResultsExtraction_ProgressUpdate into status and progress, and
 * each update raises a property-changed event. Any exception is shown in a message box and ends
 * the job in error, with progress at 100.
 */
using DaylightAnalysisResults.data;
using System;
using System.Linq;

namespace DaylightAnalysisWizard.job_objects
{
    public class jobjectResultsFile : jobject
    {
        //Do things.
        public override void start()
        {
            isStartedField = true;
            startTimeField = DateTime.Now;
            statusField = "Saving Data...";

            try
            {
                //Make a document and populate it.


                DAResultDocument resultsDocument = DAResultDocument.data;


                //Add a listener to delegate the progress.
                ResultsExtraction.ProgressUpdate += new ResultsExtraction.ProgressUpdateHandler(ResultsExtraction_ProgressUpdate);



                //Populate the document
                ResultsExtraction.PopulateData(ref resultsDocument, WizardIO.get());


                resultsDocument.Save(WizardIO.get().OutputPaths.PathResultsFile);

                progressField = 100;
                statusField = "Finished.";
                isFinishedField = true;
                endTimeField = DateTime.Now;

                RaiseJobFinishedEvent();
            }

            catch (Exception e)
            {
                System.Windows.Forms.MessageBox.Show(e.ToString());
                progressField = 100;
                IsError = true;
                statusField = "ERROR!";
                isFinishedField = true;
                endTimeField = DateTime.Now;
                // Both success and failure raise the job-finished event, so listeners learn that
                // the job has ended either way.
                RaiseJobFinishedEvent();

            }
        }

      

        //Handle progress updates from the results extraction.
        private void ResultsExtraction_ProgressUpdate(ResultExtraction.ProgressMessage message)
        {
            // The status reads as the stage, then a colon and a space, then the message.
            statusField = message.Stage+ ": " + message.Message;
            progressField = message.Value;
            RaisePropertyChangedEvent();

        }
    }
}
