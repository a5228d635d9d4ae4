' Lets the user choose which zones to export and where to write them, then saves them when the
' page is validated. Initialise builds a tree with an Included and an Excluded branch and fills
' Included with the zones from theApp.cbdmData. It also derives a default folder and file name
' from the t3d root path and shows that path. The radio buttons choose no save, one file, or one
' file per zone, and the browse button changes the stored folder and name. ValidatePage confirms
' any overwrite, then passes the zones under the Included branch, the folder and an optional
' single file name to CBDMDataSaver.
Imports EDSL.Controls

Public Class pnlSaveZoneData
    Inherits pnlBase
#Region "Private Properties/Methods"
    ''' <summary>
    ''' Appended to the default file name, and used to detect existing results files in per-zone
    ''' mode.
    ''' </summary>
    Private FileExtension As String = My.Resources.defaultCBDMFileExtension
    Private _treeModel As Tree.TreeModel
    Private _includeNode As IncludeExcludeNode
    Private _excludeNode As IncludeExcludeNode
    Private _zoneSelectHelper As ZoneSelectionHelper
    Private _fileName As String
    Private _directoryName As String

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Public Overrides Function Initialise() As Boolean
        populateTreeView()
        ' The fields are passed ByRef so that setPaths writes into them. This must come before
        ' updateUIElements, which leaves the text box alone while either field is Nothing.
        setPaths(_fileName, _directoryName)
        updateUIElements()
    End Function

    Public Overrides Function ValidatePage() As Boolean
        ' Not saving lets the page proceed without touching disk. Any exception from checking or
        ' saving is reported, and the page stays put by returning False.
        If rbDontSave.Checked Then Return True

        Try

            If Not checkPathValid() Then Return False
            SaveTheFiles()
        Catch ex As Exception
            MessageBox.Show("Could not save CBDM Files: " & ex.Message)
            Return False
        End Try

        Return True
    End Function

    Private Function checkPathValid()
        Dim filepath As String = Nothing
        If rbOneFile.Checked Then
            ' In one-file mode an existing file is deleted up front once the user agrees. A failed
            ' delete, such as on a locked file, therefore stops the page before any save.
            filepath = IO.Path.Combine(_directoryName, _fileName)
            If IO.File.Exists(filepath) Then
                If MessageBox.Show("File exists. Overwrite?", "File Exists", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Try
                        IO.File.Delete(filepath)
                    Catch ex As Exception
                        MessageBox.Show("Couldn't overwrite file - is it in use?", "File Exists", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End Try
                Else
                    Return False
                End If
            End If
        ElseIf rbOnePerZone.Checked Then
            ' Per-zone mode only warns and deletes nothing. Any file with the extension at the top
            ' level of the folder triggers the prompt.
            If IO.Directory.GetFiles(_directoryName, "*" & FileExtension, IO.SearchOption.TopDirectoryOnly).Count > 0 Then
                If MessageBox.Show("Folder already contains results files. Any existing ones may be overwritten. Continue?", "Folder not empty!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    Private Sub populateTreeView()
        ' Create treemodel and add include/exclude nodes to it
        _treeModel = New Tree.TreeModel
        tvSelectZones.Model = _treeModel
        _includeNode = New IncludeExcludeNode("Included")
        _excludeNode = New IncludeExcludeNode("Excluded")
        _treeModel.Nodes.Add(_includeNode)
        _treeModel.Nodes.Add(_excludeNode)
        ' Create gui-interaction object
        _zoneSelectHelper = New ZoneSelectionHelper(Me, Me.tvSelectZones, Me.RightClickMenu, _includeNode, _excludeNode, Me.IncludeToolStripMenuItem, Me.ExcludeToolStripMenuItem)
        ' Add the zones in...
        Dim included = theApp.cbdmData.Zones.ToList
        ' With no zones and a debugger attached, the Included branch gets placeholder zones
        ' instead. Without a debugger the loop below adds nothing.
        If included Is Nothing OrElse included.Count = 0 Then
            If Debugger.IsAttached Then
                populateTestData(_includeNode, ZoneNode.iconstate.zoneIncluded, 200)
                Return
            End If
        End If

        For Each zone In included
            _includeNode.Nodes.Add(New ZoneNode(zone.Name, New Guid(zone.GUID), Me.zoneIcons, ZoneNode.iconstate.zoneIncluded, ""))
        Next

    End Sub

    ''' <summary>
    ''' The parameters shadow the fields of the same names, so the assignments reach the fields only
    ''' through the ByRef arguments. For example, a root path of C:\p\model.t3d gives directory C:\p
    ''' and file name model followed by FileExtension.
    ''' </summary>
    Private Sub setPaths(ByRef _fileName As String, ByRef _directoryName As String)
        _directoryName = IO.Path.GetDirectoryName(theApp.WzdData.t3dRootPath)
        _fileName = IO.Path.GetFileNameWithoutExtension(theApp.WzdData.t3dRootPath)
        _fileName &= FileExtension
    End Sub

    Private Sub updateUIElements()
        If _directoryName IsNot Nothing AndAlso _fileName IsNot Nothing Then
            Dim path As String = _directoryName
            ' Per-zone mode shows only the folder, while one-file mode shows the full file path.
            If rbOneFile.Checked Then
                path = IO.Path.Combine(path, _fileName)
            End If

            txtPath.Text = path
        End If

    End Sub

    Private Sub populateTestData(node As IncludeExcludeNode, icon As ZoneNode.iconstate, number As Integer)
        ' The range is inclusive, so a number of 200 adds 201 nodes, Zone 0 through Zone 200, each
        ' with a new Guid.
        For x As Integer = 0 To number

            node.Nodes.Add(New ZoneNode("Zone " & x, Guid.NewGuid, zoneIcons, icon, ""))

        Next
    End Sub

    Private Sub SaveTheFiles()
        Dim singleFilename As String = Nothing
        If rbOneFile.Checked Then
            ' singleFilename stays Nothing unless one-file mode is checked.
            singleFilename = _fileName
        End If

        CBDMDataSaver.SaveData(New CBDMDataSaveArgs(getIncludedZones, _directoryName, theApp.WzdData, singleFilename))

    End Sub

    Private Function getIncludedZones() As List(Of CBDMZone)
        Dim guids As New List(Of Guid)

        ' Zones are matched by Guid. The result follows the order of the nodes under Included, and
        ' each node adds every cbdmData zone whose GUID matches it.
        For Each x As ZoneNode In _includeNode.Nodes
            guids.Add(x.zoneGuid)
        Next

        Dim zones As New List(Of CBDMZone)
        For Each tasGuid As Guid In guids
            For Each zone In theApp.cbdmData.Zones
                If Guid.Equals(tasGuid, New Guid(zone.GUID)) Then
                    zones.Add(zone)
                End If
            Next
        Next

        Return zones
    End Function

#End Region
#Region "Radio button and button click handlers"
    ''' <summary>
    ''' Only rbOneFile is wired to this handler. Switching into or out of one-file mode toggles it,
    ''' and that is the only switch that changes the form of the shown path.
    ''' </summary>
    Private Sub rb_CheckedChanged(sender As Object, e As EventArgs) Handles rbOneFile.CheckedChanged
        updateUIElements()
    End Sub

    Private Sub btnDir_Click(sender As Object, e As EventArgs) Handles btnDir.Click
        If rbDontSave.Checked Then Return

        If rbOneFile.Checked Then
            ' In one-file mode the dialog sets both the folder and the name. In per-zone mode only
            ' the folder changes and the previous file name is kept.
            Dim dialog = New SaveFileDialog()
            dialog.InitialDirectory = _directoryName
            dialog.Filter = $"tcbdm files (*{My.Resources.defaultCBDMFileExtension})|*{My.Resources.defaultCBDMFileExtension}"
            If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                _directoryName = IO.Path.GetDirectoryName(dialog.FileName)
                _fileName = IO.Path.GetFileName(dialog.FileName)
            End If
        ElseIf rbOnePerZone.Checked Then
            Dim dialog = New FolderBrowserDialog()
            dialog.SelectedPath = _directoryName
            If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                _directoryName = dialog.SelectedPath
            End If
        End If
        updateUIElements()
    End Sub

#End Region
End Class
