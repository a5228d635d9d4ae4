/*
 * Collects validation problems as tree nodes that a tree control can display, each with a message,
 * a severity, a zone label and a property label. ErrHandler owns one shared list that its check
 * methods append to. The list is never cleared here, so repeated checks on the same instance add
 * to what earlier checks found. Each check returns false if it added anything, and it still
 * reports every problem it finds rather than stopping at the first.
 */
using System;

using System.Collections.Generic;

using Excel = Microsoft.Office.Interop.Excel;



namespace LEEDSpreadsheetTool
{
    /// <summary>
    /// A tree-control node that carries one reported problem; the severity is fixed at construction
    /// and is exposed read-only.
    /// </summary>
    public class ErrNodes : EDSL.Controls.Tree.Node
    {
        public string TheError { get; set; }

        /*Choose which Icon is displayed for this node from an enumerated list of issues, there should be no
         * default value for this Icon Path
         */
        private IssueType issueTypeField;

        /*The name of the zone the error arises from*/
        private string zoneNameField;

        private string propertyField;

        /// <summary>
        /// Looks up the icon on every read from the stored severity: Error maps to "error", Warning
        /// to "warning" and Notification to "information".
        /// </summary>
        public System.Drawing.Image TheIcon 
        {
            get
            {
                switch (this.issueTypeField)
                {
                    case IssueType.Error:
                        {
                            return RManager.getImage("error");
                        }

                    case IssueType.Warning:
                        {
                            return RManager.getImage("warning");
                        }

                    case IssueType.Notification:
                        {
                            return RManager.getImage("information");
                        }

                    // Any IssueType value without a case here makes reading the icon throw, so a
                    // new enum member needs its own case.
                    default: throw new NotImplementedException("The IssueType enum has an unexpected member.");
                }
            }
        }

        public IssueType IssueType
        {
            get
            {
                return issueTypeField;
            }

        }

        public string ZoneName
        {           
           get
            {
                return zoneNameField;
            }
        }
        public string Property
        {
            get
            {
                return propertyField;
            }

        }


        public ErrNodes(string error, IssueType type, string name, string property)
        {
            this.TheError = error;
            this.issueTypeField = type;
            this.zoneNameField = name;
            this.propertyField = property;
        }
    }

    /// <summary>
    /// Gathers problems from the checks below into errorList for the caller to display.
    /// </summary>
    public class ErrHandler
    {
        /*contains the list of all the errors that we want to report on and some helper
         * methods for checking and maintaining that error list*/

        public List<ErrNodes> errorList;

        public ErrHandler()
        {
            errorList = new List<ErrNodes>();
        }

        /// <summary>
        /// Expects one entry per study and file type, keyed by the study name followed by the
        /// extension, for example "Proposed.tbd" or "Baseline90.tpd". That makes 5 × 3 = 15
        /// required keys.
        /// </summary>
        public bool checkFilePaths(Dictionary<string, string> dict)

        {
            /* -----------------------
             * variables
             * -----------------------
             */
            String[] fileTypes = { ".tbd", ".tsd", ".tpd" };
            String[] studyList = { "Proposed", "Baseline0", "Baseline90",
                    "Baseline180", "Baseline270" };
            int i, j = 0;
            bool noErrors = true;

            for (i = 0; i < studyList.Length; i++)
            {
                for (j = 0; j < fileTypes.Length; j++)
                {
                    // Only the presence of the key is tested; the path stored under it is not
                    // looked at.
                    if (!dict.ContainsKey(studyList[i] + fileTypes[j]))
                    {
                        // The message shows the extension in upper case, for example "Baseline180
                        // .TSD".
                        errorList.Add(new ErrNodes("90.1 studio file is missing the file path to file "
                             + studyList[i] + " " + fileTypes[j].ToUpperInvariant(), 
                            global::LEEDSpreadsheetTool.IssueType.Error
                            , "Missing File Paths", "NPO"));
                        noErrors = false;
                    }
                }
            }
            return noErrors;
        }

        /// <summary>
        /// Checks that the workbook has a worksheet for every name in
        /// LeedWorkSheet.leedWorkSheetArray and adds one Error node for each name that is missing.
        /// </summary>
        public bool checkWorkbookSheets(Excel.Workbook wkBook)
        {
            bool noErrors = true;
            foreach (string acceptedSheetName in LeedWorkSheet.leedWorkSheetArray)
            {
               
                    try
                { 
                    // Looking up a sheet name that is not in the workbook throws, so the catch
                    // block is where a missing sheet is detected; the sheet that is found is not
                    // used.
                    Excel.Worksheet workSheet = wkBook.Worksheets[acceptedSheetName];
                }
                catch
                {
                    errorList.Add(new LEEDSpreadsheetTool.ErrNodes("LEED Minimum Energy" +
                    " Performance Calculator workbook missing " + acceptedSheetName + " worksheet.",
                    LEEDSpreadsheetTool.IssueType.Error, "Missing Work Sheets", "Leed Workbook"));
                    noErrors = false;
                }

                
                
            }
           
            return noErrors;
        }
    }
}
