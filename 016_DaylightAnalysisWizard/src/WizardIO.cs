/*
 * Holds the wizard's session state in one shared instance: the chosen weather year, the output
 * paths, the existing and proposed T3D documents, the zone pairs and singles chosen for analysis,
 * and the job objects opened during the run. openT3D keeps at most one open document per type.
 * ApplicationClosing, shaped as an event handler, closes every job object and both documents when
 * the application shuts down.
 */
using System.Collections.Generic;
using DaylightAnalysis;


namespace DaylightAnalysisWizard
{
    public partial class WizardIO
    {
        public const int curFileVersion = 1;

        #region singleton

        private static WizardIO WizardIOSingleton;

        private WizardIO() { }

        /// <summary>
        /// Creates the shared instance lazily on the first call; later calls return the same
        /// object, so its state lasts for the whole process.
        /// </summary>
        public static WizardIO get()
        {
            if (WizardIOSingleton == null) WizardIOSingleton = new WizardIO();
            return WizardIOSingleton;
        }

        #endregion


        public WeatherYear WeatherYear
        {
            get
            {
                return weatherYearField;
            }
            set
            {
                weatherYearField = value;
            }
        }

        private outputPaths outPathsField = new outputPaths();

        public outputPaths OutputPaths
        {
            get
            {
                return outPathsField;
            }
        }

        #region T3D
        public T3DDocument ExistingT3D
        {
            get
            {
                return t3dExistingField;
            }
        }

        public T3DDocument ProposedT3D
        {
            get
            {
                return t3dProposedField;
            }
        }

        /// <summary>
        /// Before opening the new document, closes the one already open for the requested type,
        /// passing false to close; the document of the other type stays open, and a type other than
        /// Existing or Proposed changes nothing.
        /// </summary>
        public void openT3D(string fpath, T3DType type)
        {
            if (t3dExistingField != null && type == T3DType.Existing)
            {
                t3dExistingField.close(false);
            }
            if (t3dProposedField != null && type == T3DType.Proposed)
            {
                t3dProposedField.close(false);
            }
            if (type == T3DType.Existing)
            {
                t3dExistingField = T3DDocument.open(fpath, type);
            }
            if (type == T3DType.Proposed)
            {
                t3dProposedField = T3DDocument.open(fpath, type);
            }
            return;
        }
        #endregion

        #region Zone Pairs and Singles
        public void addZonePair(ZonePair zonePair)
        {
            this.ZonePairs.Add(zonePair);
        }

        private List<ZonePair> zonePairsField;
        private List<ZoneSingle> zoneSinglesField;

        public List<ZonePair> ZonePairs
        {
            get
            {
                if (zonePairsField == null)
                {
                    zonePairsField = new List<ZonePair>();
                }
                return zonePairsField;
            }
        }

        public List<ZoneSingle> ZoneSingles
        {
            get
            {
                if (zoneSinglesField == null)
                {
                    zoneSinglesField = new List<ZoneSingle>();
                }
                return zoneSinglesField;
            }
        }

        /// <summary>
        /// Builds a new list on each call, with pairs first and singles after, so adding to or
        /// removing from the result leaves ZonePairs and ZoneSingles unchanged.
        /// </summary>
        public List<IZoneTreeViewRepresentation> ZoneITreeviewRepresentations
        {
            get
            {
                List<IZoneTreeViewRepresentation> ret =
                    new List<IZoneTreeViewRepresentation>();
                foreach (IZoneTreeViewRepresentation zonePair in this.ZonePairs)
                {
                    ret.Add(zonePair);
                }
                foreach (IZoneTreeViewRepresentation zoneSingle in this.ZoneSingles)
                {
                    ret.Add(zoneSingle);
                }
                return ret;
            }
        }
        #endregion

        /// <summary>
        /// Null until the first addJobObject call and again after ClearJobObjects, so code that
        /// reads JobObjects must check for null, as ApplicationClosing does.
        /// </summary>
        private List<jobject> JobObjectsField;
        internal List<jobject> JobObjects
        {
            get
            {
                return this.JobObjectsField;
            }
        }
        public void addJobObject(jobject job)
        {
            if (this.JobObjectsField == null)
            {
                this.JobObjectsField = new List<jobject>();
            }
            this.JobObjectsField.Add(job);
        }

        #region Application closing
        
        public void ApplicationClosing(object sender, System.EventArgs e)
        {
            if (this.JobObjects != null)
            {
                foreach (jobject jobject in this.JobObjects)
                {
                    jobject.close();
                }
            }
            if (this.ExistingT3D != null)
            {
                this.ExistingT3D.close(false);
            }
            if (this.ProposedT3D != null)
            {
                this.ProposedT3D.close(false);
            }
        }

        /// <summary>
        /// Closes each job and then drops the list, so the next addJobObject starts a new one; when
        /// no jobs exist, it returns without doing anything.
        /// </summary>
        public void ClearJobObjects()
        {
            if (this.JobObjectsField == null) return;
            foreach (jobject job in this.JobObjectsField)
            {
                job.close();
            }
            this.JobObjectsField = null;
        }

        #endregion
    }
}
