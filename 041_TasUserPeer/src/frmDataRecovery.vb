''' <summary>
''' Collects a working folder and a source T3D path through dialogs, then runs DataRecovery actions
''' on them. Before each action, setDirectories copies both box values into DataRecovery's shared
''' paths, so every action uses the current text. The constructor subscribes DataRecovery's
''' ProgressUpdate and StatusUpdate events to the progress bar and status label. Resending jobs is
''' handed to subscribers of sendNewJobs.
''' </summary>
Public Class frmDataRecovery
    ''' <summary>
    ''' Runs on double-click; the box text changes only when the dialog is confirmed, so cancelling
    ''' leaves it as it was.
    ''' </summary>
    Private Sub txtbxWorkingDirectory_TextChanged(sender As Object, e As EventArgs) Handles txtbxWorkingDirectory.DoubleClick
        Dim fileDialog As New FolderBrowserDialog
        If fileDialog.ShowDialog() = DialogResult.OK Then
            txtbxWorkingDirectory.Text = fileDialog.SelectedPath.ToString
        End If
    End Sub

    Private Sub txtbxSourceT3D_TextChanged(sender As Object, e As EventArgs) Handles txtbxSourceT3D.DoubleClick
        Dim fileDialog As New OpenFileDialog
        If fileDialog.ShowDialog() = DialogResult.OK Then
            txtbxSourceT3D.Text = fileDialog.FileName.ToString
        End If
    End Sub
    Public Event sendNewJobs()
    ''' <summary>
    ''' The text is not checked here; False and the warning come only if one of the assignments
    ''' throws.
    ''' </summary>
    Private Function setDirectories() As Boolean
        Try
            DataRecovery.sourceT3Dpath = txtbxSourceT3D.Text
            DataRecovery.dataDirectory = txtbxWorkingDirectory.Text
            setDirectories = True
        Catch ex As Exception
            MsgBox("Invalid source T3D or dataDirectory!", vbExclamation)
            setDirectories = False
        End Try
    End Function

    Private Sub btnValidate_Click(sender As Object, e As EventArgs) Handles btnValidate.Click
        Dim list As String = ""
        If setDirectories() = True Then
            Dim collec As Collection = DataRecovery.listInvalidFiles()
            If collec.Count > 0 Then
                Dim amount As Integer = 0

                ' Each invalid file gets its own line, so two items give "2 invalid files found:"
                ' followed by both names.
                For Each item As String In collec
                    list += vbNewLine + item.ToString
                    amount += 1
                Next
                MsgBox(amount & " invalid files found: " & list, vbExclamation)
            Else
                MsgBox("No invalid files found.", MsgBoxStyle.Information)
            End If
            statUpdate("Finished.")
            progUpdate(0)
        End If

    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Subscribed at construction so progress and status reported during any button action
        ' reach the bar and label.
        AddHandler DataRecovery.ProgressUpdate, AddressOf progUpdate
        AddHandler DataRecovery.StatusUpdate, AddressOf statUpdate
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub progUpdate(progress As Integer)
        ' A value outside the bar's Minimum to Maximum range makes this assignment throw.
        pbar.Value = Math.Floor(progress)
    End Sub
    Private Sub statUpdate(status As String)
        lblStatus.Text = status
    End Sub
    Private Sub btnGetResults_Click(sender As Object, e As EventArgs) Handles btnGetResults.Click
        If setDirectories() Then
            DataRecovery.GetResults()
        End If

    End Sub

    Private Sub btnResend_Click(sender As Object, e As EventArgs) Handles btnResend.Click
        MsgBox("Warning: Not in background worker yet, so may have pumping issues!", vbExclamation)
        If setDirectories() = True Then
            ' Paths are stored first, so any handler of this event reads the current folder and
            ' T3D values.
            RaiseEvent sendNewJobs()
        End If
    End Sub
End Class
