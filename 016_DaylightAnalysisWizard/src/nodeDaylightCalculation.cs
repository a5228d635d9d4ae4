/*
 * Tree nodes that show daylight calculation jobs in the wizard. A pair node groups an
 * existing-model and a proposed-model calculation node as its children and names itself after the
 * calculation types of one of them; it also relays a parameterless change notification to its own
 * listeners. Each calculation node wraps one jobject and turns its times, progress, status and
 * calculation settings into display values, giving an empty string when the job has no settings.
 */
using DaylightAnalysis;
using EDSL.Controls.Tree;
using System.Collections.Generic;

namespace DaylightAnalysisWizard
{
    internal class nodeDaylightCalculationPair : Node
    {
        public delegate void PropertyChangedEventHandler();

        private nodeDaylightCalculation nodeExistingField;

        private nodeDaylightCalculation nodeProposedField;

        private WizardIO data = WizardIO.get();

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Either node may be null; only non-null ones become children, but both are kept for
        /// building the name.
        /// </summary>
        public nodeDaylightCalculationPair(nodeDaylightCalculation nodeExisting, nodeDaylightCalculation nodeProposed)
        {
            nodeExistingField = nodeExisting;
            nodeProposedField = nodeProposed;
            if (nodeExisting != null)
            {
                base.Nodes.Add(nodeExisting);
            }
            if (nodeProposed != null)
            {
                base.Nodes.Add(nodeProposed);
            }
        }

        /// <summary>
        /// Shaped to subscribe to a job's PropertyChanged event; it relays the call with no
        /// arguments to this node's own listeners and does nothing when none are attached.
        /// </summary>
        public void jobjectPropertyChangedEventHandler()
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged();
            }
        }

        public string Name => "Job [" + strCalcTypes + "]";

        /// <summary>
        /// Takes the types from the existing node when present, otherwise from the proposed one,
        /// and prefixes each with a space; for types A and B, Name becomes "Job [ A B]". With
        /// neither node the text is empty, giving "Job []".
        /// </summary>
        private string strCalcTypes
        {
            get
            {
                string text = "";
                nodeDaylightCalculation nodeDaylightCalculation = null;
                if (nodeExistingField != null)
                {
                    nodeDaylightCalculation = nodeExistingField;
                }
                else if (nodeProposedField != null)
                {
                    nodeDaylightCalculation = nodeProposedField;
                }
                if (nodeDaylightCalculation != null)
                {
                    foreach (CalculationTypes calcType in nodeDaylightCalculation.calcTypes)
                    {
                        text = text + " " + calcType.ToString();
                    }
                    return text;
                }
                return text;
            }
        }
    }
    internal class nodeDaylightCalculation : Node
    {
        private string nameField;

        private jobject jobjectField;

        private List<CalculationTypes> calcTypesField;

        /// <summary>
        /// Shown as 24-hour clock time only, so the date is dropped; a start at 14:05:09 on any day
        /// reads "14:05:09".
        /// </summary>
        public string StartTime
        {
            get
            {
                _ = jobjectField.StartTime;
                return jobjectField.StartTime.ToString("HH:mm:ss");
            }
        }

        public string EndTime
        {
            get
            {
                _ = jobjectField.EndTime;
                return jobjectField.EndTime.ToString("HH:mm:ss");
            }
        }

        public double Progress => jobjectField.Progress;

        public string Status => jobjectField.Status;

        public string Name => nameField;

        /// <summary>
        /// Built once and cached: merges every list in the settings' CalcTypes values, keeping
        /// first-seen order and dropping repeats, so lists [A, B] and [B, C] give [A, B, C]. Later
        /// changes to the settings are not reflected. Without a job, the cached result stays empty.
        /// </summary>
        public List<CalculationTypes> calcTypes
        {
            get
            {
                if (calcTypesField != null)
                {
                    return calcTypesField;
                }
                calcTypesField = new List<CalculationTypes>();
                if (jobjectField == null)
                {
                    return calcTypesField;
                }
                foreach (List<CalculationTypes> value in jobjectField.calcSettings.CalcTypes.Values)
                {
                    foreach (CalculationTypes item in value)
                    {
                        if (!calcTypesField.Contains(item))
                        {
                            calcTypesField.Add(item);
                        }
                    }
                }
                return calcTypesField;
            }
        }

        /// <summary>
        /// Like the other calc properties below, returns the setting's default text form, or an
        /// empty string when the job has no settings; a job must have been supplied, since it is
        /// dereferenced without a check.
        /// </summary>
        public string calcAccuracy
        {
            get
            {
                if (jobjectField.calcSettings != null)
                {
                    return jobjectField.calcSettings.DaylightAccuracy.ToString();
                }
                return "";
            }
        }

        public string calcTime
        {
            get
            {
                if (jobjectField.calcSettings != null)
                {
                    return jobjectField.calcSettings.CalculationDate.ToString();
                }
                return "";
            }
        }

        public string calcGridSize
        {
            get
            {
                if (jobjectField.calcSettings != null)
                {
                    return jobjectField.calcSettings.DisplayGridSize.ToString();
                }
                return "";
            }
        }

        public string calcAreaMargin
        {
            get
            {
                if (jobjectField.calcSettings != null)
                {
                    return jobjectField.calcSettings.AreaMarginFromWalls.ToString();
                }
                return "";
            }
        }

        public string calcWorkingPlaneHeight
        {
            get
            {
                if (jobjectField.calcSettings != null)
                {
                    return jobjectField.calcSettings.WorkingPlaneHeight.ToString();
                }
                return "";
            }
        }

        public string calcCloudiness
        {
            get
            {
                if (jobjectField.calcSettings != null)
                {
                    return jobjectField.calcSettings.SkyClarityField.ToString();
                }
                return "";
            }
        }

        public string calcSkySun
        {
            get
            {
                if (jobjectField.calcSettings != null)
                {
                    return jobjectField.calcSettings.SunAndSky.ToString();
                }
                return "";
            }
        }

        public string calcSkyType
        {
            get
            {
                if (jobjectField.calcSettings != null)
                {
                    return jobjectField.calcSettings.SkyType.ToString();
                }
                return "";
            }
        }

        /// <summary>
        /// Distinguishes missing settings, which give an empty string, from settings whose pane
        /// position flag has no value, which give the text "null".
        /// </summary>
        public string UsePanePosition
        {
            get
            {
                if (jobjectField.calcSettings != null)
                {
                    if (!jobjectField.calcSettings.usePanePosition.HasValue)
                    {
                        return "null";
                    }
                    return jobjectField.calcSettings.usePanePosition.Value.ToString();
                }
                return "";
            }
        }

        /// <summary>
        /// The job is fixed here and never replaced, which keeps the cached calcTypes consistent
        /// for the life of this node.
        /// </summary>
        public nodeDaylightCalculation(string name, jobject JobObject)
        {
            jobjectField = JobObject;
            nameField = name;
        }
    }
}
