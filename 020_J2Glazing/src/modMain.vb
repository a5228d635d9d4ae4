''' <summary>
''' Holds the shared building, file path and main form, and runs start-up: pick a TBD file, import
''' it, set up storeys, then aggregate glazing elements.
''' </summary>
Module modMain

    Public myJ2Building As clsJ2Building
    Public myFilePath As String
    Public myMainForm As frmMain

    Public Sub RunMain()

        Dim fd As New System.Windows.Forms.OpenFileDialog
        fd.Filter = "TBD Files (*.tbd)|*.tbd"
        fd.Title = "Select TBD File"

        ' Cancelling the dialog ends the whole application.
        If fd.ShowDialog <> Windows.Forms.DialogResult.OK Then End

        myFilePath = fd.FileName
        ImportAll()
        InitialiseStoreys()
        UpdateElements()
        myMainForm.Label1.Text = myFilePath

    End Sub

    Public Sub RefreshAll()

        myMainForm.tvaStoreys.Refresh()
        myMainForm.DataGridView1.Refresh()
        modResult.RefreshResults()

    End Sub

End Module
