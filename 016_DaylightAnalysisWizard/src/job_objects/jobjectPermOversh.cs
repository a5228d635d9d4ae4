/*
 * Runs a chain of daylight analyses across one day, stepping the calculation time in fixed minute
 * intervals from 06:00 up to 18:00. The constructor subscribes to the document's DaylightEvent and
 * fixes the day window from the settings' CalculationDate. start() launches the first run, and
 * each Complete event advances the time and launches the next run, so the runs are chained by
 * events rather than by a loop. An Error event, or reaching the end of the window, unsubscribes
 * and raises the finished event.
 */
using System;

namespace DaylightAnalysisWizard.job_objects
{
    internal class jobjectPermOversh : jobject
    {
        #region Fields

        private DateTime startTime, endTime, currentTime;
        private UserSettings settings;
        private int calcIntervalMinutes;

        #endregion

        #region Constructors

        public jobjectPermOversh(DaylightAnalysis.T3DDocument document, DaylightAnalysis.DaylightCalculationSettings settings)
        {
            this.settings = UserSettings.get();
            this.calcIntervalMinutes = 10;

            t3dDocumentField = document;
            this.settingsField = settings;

            t3dDocumentField.DaylightEvent += this.daylightEventHandler;

            // The window is 06:00 to 18:00 on the settings' date, read here before startNext
            // starts overwriting CalculationDate with each run's time.
            startTime = new DateTime(settingsField.CalculationDate.Year, settingsField.CalculationDate.Month, settingsField.CalculationDate.Day, 6, 0, 0);
            endTime = new DateTime(settingsField.CalculationDate.Year, settingsField.CalculationDate.Month, settingsField.CalculationDate.Day, 18, 0, 0); ;

            // Interval in minutes from user settings, replacing the 10 set above; with 10 the runs
            // are at 06:00, 06:10, and so on up to 17:50.
            calcIntervalMinutes = this.settings.PO_Interval_Minutes;
        }

        #endregion

        #region Methods

        public override void start()
        {
            startTimeField = DateTime.Now;
            isStartedField = true;
            statusField = "Simulating...";
            currentTime = startTime;
            // Only the first run is started here; every later run is started from the Complete
            // branch of the handler.
            startNext(currentTime);
        }

        public void daylightEventHandler(object sender, DaylightAnalysis.EventArgs.DaylightEventArgs e)
        {
            if (e.EventType == DaylightAnalysis.EventArgs.DaylightEventType.Complete)
            {
                // Runs are at startTime plus k intervals while strictly before endTime, so 18:00
                // itself is never run.
                currentTime = currentTime.AddMinutes(calcIntervalMinutes);

                // With interval 10, after the 06:00 run currentTime is 06:10, 710 of 720 minutes
                // remain, and progress = round((1 − 710/720) × 100) = 1; the interval cancels out
                // of the ratio.
                if (currentTime < endTime)
                {
                    // progress = 100 - (ticks remainig/calcIntervalInTicks / totalDayTicks/calcIntervalInTicks)x100 = 100 - roundedup(ticks/toaldayticks)
                    progressField = Math.Round((1 - ((endTime.Subtract(currentTime).TotalMinutes/calcIntervalMinutes) / (endTime.Subtract(startTime).TotalMinutes/calcIntervalMinutes))) * 100, 0);
                            RaisePropertyChangedEvent();
                    startNext(currentTime);
                }
                else
                {
                    // Unsubscribing before raising finished stops further document events from
                    // reaching this job.
                    t3dDocumentField.DaylightEvent -= this.daylightEventHandler;
                    isFinishedField = true;
                    endTimeField = DateTime.Now;
                    IsError = false;
                    statusField = "Finished.";
                    progressField = 100;
                    RaisePropertyChangedEvent();
                    RaiseJobFinishedEvent();
                }   
            }

            if (e.EventType == DaylightAnalysis.EventArgs.DaylightEventType.Error)
            {
                // An error ends the job at that step: finished and error are both set.
                statusField = "Error: " + e.value + " " + e.message;
                // Removing the handler also stops the chain, so no later time step is started.
                t3dDocumentField.DaylightEvent -= this.daylightEventHandler;
                isFinishedField = true;
                isErrorField = true;
                RaisePropertyChangedEvent();
                RaiseJobFinishedEvent();
            }
        }

        public void startNext(DateTime dt)
        {
            // Drops the seconds and writes into the settings object passed to the constructor, so
            // it ends up holding the last run's time.
            settingsField.CalculationDate = new DateTime(dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute, 0);
            t3dDocumentField.startDaylightAnalysis(settingsField,true);
        }

        #endregion
    }
}
