Imports EDSL.Controls.Tree
Public Class frmSelectWeather
    Private regkey As String = "CIBSE2016TRYDatabase"
    Private doc As GALDAVIA.Document
    Private _tbdPath As String = Nothing

    Public Sub New(ByVal OriginalWeatherName As String, ByVal tbdPath As String)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _tbdPath = tbdPath
        If OriginalWeatherName IsNot Nothing Then
            lbl2013Weather.Text = $"The weather year used in the 2013 project was: {OriginalWeatherName}"
        Else
            lbl2013Weather.Text = "There was no weather set in the 2013 project."
        End If
        ' The models are bound once here. Later Clear and Add calls on them update both trees.
        tvWeather.Model = _leftModel
        tvDetails.Model = _rightModel
        AddHandler tvWeather.SelectionChanged, AddressOf TreeViewSelectionChanged
    End Sub

    Private Sub TreeViewSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim _treeView As TreeViewAdv = DirectCast(sender, TreeViewAdv)
        If Not _treeView.SelectedNode Is Nothing Then
            Dim nodeTag As Object = _treeView.SelectedNode.Tag
            ' Selecting a folder clears the details and blocks Continue, so only a weather year
            ' can be copied.
            If TypeOf nodeTag Is FolderNode Then
                _rightModel.Nodes.Clear()
                btnContinue.Enabled = False
            End If

            If TypeOf nodeTag Is WeatherYearNode Then
                _rightModel.Nodes.Clear()
                _rightModel.Nodes.Add(New WeatherYearNode(DirectCast(nodeTag.tag, GALDAVIA.WeatherYear)))
                btnContinue.Enabled = True
            End If

        End If
    End Sub

    Private _leftModel As New TreeModel
    Private _rightModel As New TreeModel

    Private Sub btnGALDAVIABrowse_Click(sender As Object, e As EventArgs) Handles btnGALDAVIABrowse.Click
        'Pick the GALDAVIA file to open
        'Connect to it and then show the available files
        _leftModel.Nodes.Clear()
        _rightModel.Nodes.Clear()
        ' Releases any previously opened weather database before another file is picked; a cancelled
        ' pick loads nothing.
        closeDoc()
        Dim regPath = Application.UserAppDataRegistry.GetValue(regkey, "")
        Dim OpenDatabaseFileName As New OpenFileDialog
        OpenDatabaseFileName.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path")
        OpenDatabaseFileName.Filter =
            "galdavia files (*.galdavia)|*.galdavia"

        OpenDatabaseFileName.FilterIndex = 1
        OpenDatabaseFileName.RestoreDirectory = True
        OpenDatabaseFileName.FileName = regPath
        OpenDatabaseFileName.Title = "CIBSE 2016 TRY Database"
        Dim DialogResponse As DialogResult = OpenDatabaseFileName.ShowDialog
        If DialogResponse = DialogResult.OK Then
            txtDatabasePathGALDAVIA.Text = OpenDatabaseFileName.FileName
            Application.UserAppDataRegistry.SetValue(regkey, OpenDatabaseFileName.FileName)
        Else
            Return
        End If

        ' Controls stay locked until the background load finishes, so Browse, Cancel and Continue
        ' cannot run against a half-loaded document.
        Cursor = Cursors.WaitCursor
        LockUnlockControls(False)
        ' LoadGALDAVIAData runs on a thread-pool thread. The Finally restores the cursor and buttons
        ' through Invoke even when loading throws, so the form is never left locked.
        Task.Run(
            Sub()
                Try
                    LoadGALDAVIAData(OpenDatabaseFileName.FileName)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    Invoke(
                        New MethodInvoker(
                            Sub()
                                Cursor = Cursors.Default
                                LockUnlockControls(True)
                            End Sub))
                End Try

            End Sub)

    End Sub

    Private Sub LockUnlockControls(unlock As Boolean)
        btnCancel.Enabled = unlock
        ' Continue comes back only if a node is still selected in the left tree.
        btnContinue.Enabled = unlock AndAlso tvWeather.SelectedNode IsNot Nothing
        btnGALDAVIABrowse.Enabled = unlock
    End Sub

    Private Sub LoadGALDAVIAData(ByVal fileName As String)
        doc = New GALDAVIA.Document()
        doc.openReadOnly(fileName)
        Dim root As GALDAVIA.WeatherFolder = doc.weatherRoot()
        ' The nodes are built on the loading thread; the bound model, whose events redraw the tree, is
        ' changed on the form's thread.
        Dim rootNode As New FolderNode(root)
        Invoke(New MethodInvoker(Sub() _leftModel.Nodes.Add(rootNode)))
    End Sub

    Private Sub btnContinue_Click(sender As Object, e As EventArgs) Handles btnContinue.Click
        If tvWeather.SelectedNode IsNot Nothing Then
            Dim tbdDoc As TBD.TBDDocument = New TBD.TBDDocumentClass

            ' Retries until the project file opens. On Cancel the weather database is released and
            ' the form closes without copying anything.
            While Not tbdDoc.open(_tbdPath)
                If MessageBox.Show("Cannot access source TBD - Is it open?", "Open TBD", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Cancel Then
                    closeDoc()
                    Close()
                    Exit Sub
                End If
            End While


            ' The selected node's Tag wraps a GALDAVIA.WeatherYear in its own Tag. It is copied into a
            ' new weather year on the building, and only then is the file saved and closed.
            GALDAVIAWeather.CopyWeather(tvWeather.SelectedNode.Tag.Tag, tbdDoc.Building.AddWeatherYear())
            tbdDoc.save()
            tbdDoc.close()
            If Runtime.InteropServices.Marshal.IsComObject(tbdDoc) Then Runtime.InteropServices.Marshal.ReleaseComObject(tbdDoc)

            DialogResult = DialogResult.OK
            closeDoc()
            Close()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        closeDoc()
        Close()
    End Sub

    Private Sub closeDoc()
        If doc IsNot Nothing Then
            doc.close()
        End If
        If doc IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(doc) Then
            Runtime.InteropServices.Marshal.ReleaseComObject(doc)
        End If
        ' A cancelled Browse leaves nothing loaded: a later close must not reach the released document.
        doc = Nothing
    End Sub
End Class
