' COM-visible entry point for the SolvaRex utility: a caller first hands over the TBD document
' with SetPointer, then RunSolvaRex records the utility name and file path in shared state and
' opens the explorer window modally.
Option Strict Off
Option Explicit On

Imports TBD
<Global.Microsoft.VisualBasic.ComClass(SolvaRexApp.ClassId, SolvaRexApp.InterfaceId, SolvaRexApp.EventsId)> _
Public Class SolvaRexApp

    ' These GUIDs provide the COM identity for this class and its COM interfaces.
    Public Const ClassId As String = "5B0E6C2A-3D41-4F7B-9C1E-2A8D7E4F6B01"
    Public Const InterfaceId As String = "8C3F1D2B-6A54-4E9C-B7D2-1F0A9E3C5D02"
    Public Const EventsId As String = "E4A7B9C0-2F36-4D81-A5E9-7B1C3D6F8A03"

    Public Sub SetPointer(ByVal doc As TBDDocument)
        myTBDDoc = Nothing
        myTBDDoc = doc
    End Sub

    Public Sub RunSolvaRex(ByVal filePath As String)
        UtilityName = "SolvaRex"
        TBDPath = filePath
        theExplorerForm = New SolvaRex.frmExplorer()
        ' Blocks until the window closes.
        theExplorerForm.ShowDialog()
    End Sub

End Class
