/*
 * Delegate type for a handler that receives a logged message string.
 */
namespace LEEDSpreadsheetTool {
	public delegate void MessageLoggedEventHandler(string message);
}
