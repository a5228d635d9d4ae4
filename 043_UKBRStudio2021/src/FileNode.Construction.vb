Imports EDSL.Controls.Tree
''' <summary>
''' The report node frmMain builds for a run: its text, icon, report number, building code and the
''' run it belongs to (held in Tag).
''' </summary>
Partial Friend Class FileNode

    Public Sub New()
    End Sub

    Public Sub New(text As String, image As Image, reportType As Integer, buildingType As Integer, run As Object)
        Me.Text = text
        Me.Image = image
        Me.ReportType = reportType
        Me.BuildingType = buildingType
        Me.Tag = run
    End Sub

End Class
