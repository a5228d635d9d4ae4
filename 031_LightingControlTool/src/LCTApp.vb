' COM entry point: the host passes its document to SetPointer first, then RunLightingControlTool
' shows the main form modally and afterwards clears the shared form and document references.
Option Strict On
Option Explicit On


<ComClass(LCTApp.ClassId, LCTApp.InterfaceId, LCTApp.EventsId)> _
Public Class LCTApp


    Public Const ClassId As String = "9F53C00F-BE1C-4897-B6A7-621F376B994F"
    Public Const InterfaceId As String = "0ABCF5F3-AB45-4be5-BA88-7CEC86291890"
    Public Const EventsId As String = "5F322036-2DB2-435e-9532-B84F1347F25C"


    Public Sub SetPointer(doc As TBD.TBDDocument)
        tbdActiveDoc = Nothing
        tbdActiveDoc = doc
    End Sub


    Public Sub RunLightingControlTool()
        theMainForm = New frmMain
        theMainForm.ShowDialog()
        ' ExitLCT can set theMainForm to Nothing while the dialog runs.
        If Not theMainForm Is Nothing Then theMainForm.Close()
        theMainForm = Nothing
        tbdActiveDoc = Nothing
        GC.Collect()
    End Sub
End Class
