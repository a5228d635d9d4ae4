/*
 * Base for a background calculation job that tracks its own started, progress, status, error and
 * finished state for the wizard. A caller can attach a list of other jobs with setDependencies and
 * poll allDependenciesFinished before launching the job with startAsync, which runs the subclass's
 * start on a new thread. Subclasses update the protected fields and call the raise methods so
 * listeners learn of changes and completion. Afterwards, parentMerge copies the job's model
 * results into the wizard's shared existing or proposed model, and close closes and deletes the
 * job's temporary T3D file.
 */
using DaylightAnalysis;
using DaylightAnalysis.Logging;
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
namespace DaylightAnalysisWizard
{
    public abstract partial class jobject
    {
        public delegate void PropertyChangedEventHandler();

        public delegate void JobFinishedEventHandler();

        protected bool isFinishedField;

        protected double progressField;

        protected bool isErrorField;

        protected DateTime startTimeField;

        protected DateTime endTimeField;

        protected bool isStartedField;

        protected string statusField;

        /// <summary>
        /// Holds the caller's list itself rather than a copy, so jobs added to it later are seen;
        /// allDependenciesFinished locks on this same list object.
        /// </summary>
        private List<jobject> dependencies;

        public bool IsStarted => isStartedField;

        public double Progress => progressField;

        public string Status => statusField;

        public bool IsError
        {
            get
            {
                return isErrorField;
            }
            set
            {
                isErrorField = value;
            }
        }

        public DateTime StartTime => startTimeField;

        public DateTime EndTime => endTimeField;

        public bool IsFinished => isFinishedField;

        public DaylightCalculationSettings calcSettings => settingsField;

        public event PropertyChangedEventHandler PropertyChanged;

        public event JobFinishedEventHandler JobFinished;

        public abstract void start();

        public void setDependencies(List<jobject> jobs)
        {
            dependencies = jobs;
        }

        /// <summary>
        /// Returns true when no list was set; otherwise returns false as soon as any listed job
        /// other than this one is unfinished, so a job may appear in the shared list without
        /// blocking itself.
        /// </summary>
        public bool allDependenciesFinished()
        {
            if (dependencies == null)
            {
                return true;
            }
            lock (dependencies)
            {
                foreach (jobject dependency in dependencies)
                {
                    if (!dependency.IsFinished && dependency != this)
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        public void startAsync()
        {
            // Set before the thread starts, so a poller sees the job as started at once, even
            // before start has begun running.
            isStartedField = true;
            Thread thread = new Thread(start);
            thread.Start();
        }

        /// <summary>
        /// Copes with having no subscribers; subclasses may override to add behaviour around the
        /// notification.
        /// </summary>
        protected virtual void RaisePropertyChangedEvent()
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged();
            }
        }

        protected virtual void RaiseJobFinishedEvent()
        {
            if (this.JobFinished != null)
            {
                this.JobFinished();
            }
        }

        public void close()
        {
            if (t3dDocumentField != null)
            {
                // The path is read first because the document is closed before its file is
                // removed; a failed delete is logged as an error and not rethrown.
                string filePath = t3dDocumentField.FilePath;
                t3dDocumentField.close(false);
                try
                {
                    File.Delete(filePath);
                }
                catch (Exception arg)
                {
                    string message = "Could not delete temporary T3D: " + arg;
                    MsgLog.getLog().addEntry(new Entry(Stage.Unassigned, EntryType.Error, message));
                }
            }
        }

        public void parentMerge()
        {
            if (t3dDocumentField != null)
            {
                // Results go to the wizard's model of the same type; any other model type merges
                // nothing.
                if (t3dDocumentField.ModelType == T3DType.Existing)
                {
                    WizardIO.get().ExistingT3D.absorbResults(t3dDocumentField);
                }
                if (t3dDocumentField.ModelType == T3DType.Proposed)
                {
                    WizardIO.get().ProposedT3D.absorbResults(t3dDocumentField);
                }
            }
        }
    }
}
