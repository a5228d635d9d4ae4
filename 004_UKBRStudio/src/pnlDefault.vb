''' <summary>
''' The empty view frmMain shows in its main panel before a project is opened (SetMainView then
''' replaces it with the wizard or the report view).
''' </summary>
Public Class pnlDefault
    Inherits UserControl
End Class
