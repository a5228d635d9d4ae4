''' <summary>
''' One source TBD opened for a report run: CreateCOM (handed to Retry.RetryAction) creates the
''' document, the caller opens it read-only, reads it and releases it by setting TBD to Nothing.
''' </summary>
Public Class tbdBatch
    Public TBD As Global.TBD.TBDDocument
    Private ReadOnly projectField As UKBRData.Project

    Public Sub New(ByVal p As UKBRData.Project)
        projectField = p
    End Sub

    Public Sub CreateCOM()
        TBD = New Global.TBD.TBDDocument
    End Sub
End Class
