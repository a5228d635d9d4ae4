/*
 * A tree node that holds one issue: its message, its issue type, the name it was raised for and an
 * optional property, with an icon picked from the issue type each time it is read.
 */
using System;
using System.Drawing;
using EDSL.Controls.Tree;
using TM59Wizard.Other;

namespace TM59Wizard.Error_Form
{
    public class ErrorNodes : Node
    {
        #region Private Class Variables
        private IssueType issueTypeField;
        private string zoneNameField;
        private string propertyField;
        #endregion

        #region Public Class Variables
        public string TheError { get; set; }
        public Image TheIcon
        {
            get
            {
                // Error, Warning and Notification each map to a resource image; any other enum
                // value throws rather than showing no icon.
                switch (issueTypeField)
                {
                    case IssueType.Error:
                        return RM.GetImage("error");
                    case IssueType.Warning:
                        return RM.GetImage("warning");
                    case IssueType.Notification:
                        return RM.GetImage("information");
                    default:
                        // Something's gone wrong!
                        throw new NotImplementedException("The IssueType enum has an unexpected member.");
                }
            }
        }
        public IssueType IssueType
        {
            get { return issueTypeField; }
        }
        public string ZoneName
        {
            get { return zoneNameField; }
        }
        public string Property
        {
            get { return propertyField; }
        }
        #endregion

        #region Class Methods
        /// <summary>
        /// When property is omitted, Property returns null. Only TheError can be changed after
        /// construction, through its public setter.
        /// </summary>
        public ErrorNodes(string error, IssueType type, string name, string property = null)
        {
            TheError = error;

            issueTypeField = type;
            zoneNameField = name;
            propertyField = property;
        }
        #endregion

    }
}
