/*
 * Severity levels for an issue: error, warning or notification.
 */
namespace LEEDSpreadsheetTool {
public enum IssueType
	{
		Error,
		Warning,
		Notification
	}
}
