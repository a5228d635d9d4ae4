' COM-visible entry point for the RenvoLio utility: a caller first hands over the TBD document
' with SetPointer, then RunRenvoLio records the utility name and file path in shared state and
' opens the explorer window modally.
Option Strict Off
Option Explicit On

Imports TBD
<Global.Microsoft.VisualBasic.ComClass(RenvoLioApp.ClassId, RenvoLioApp.InterfaceId, RenvoLioApp.EventsId)> _
Public Class RenvoLioApp

    ' These GUIDs provide the COM identity for this class and its COM interfaces.
    Public Const ClassId As String = "7D2E4A91-5C38-4B6F-8E1A-3F9B0C6D2E11"
    Public Const InterfaceId As String = "A1C5F7E3-9B24-4D60-B8F2-6E0D4C1A3B12"
    Public Const EventsId As String = "C9E3B1D5-4A72-4F18-9D6C-2B8A7E5F0C13"

    Public Sub SetPointer(ByVal doc As TBDDocument)
        myTBDDoc = Nothing
        myTBDDoc = doc
    End Sub

    Public Sub RunRenvoLio(ByVal filePath As String)
        UtilityName = "RenvoLio"
        TBDPath = filePath
        theExplorerForm = New RenvoLio.frmExplorer()
        ' Blocks until the window closes.
        theExplorerForm.ShowDialog()
    End Sub

End Class
