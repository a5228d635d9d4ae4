' Handles the main form's file commands: on load it registers the .npo file type with Windows and
' opens any project path passed as the first command-line argument. Closing the form offers to
' save unsaved changes before the project is closed. The New, Open, Save and Add commands all act
' on the shared myProject, so they assume a project is loaded. Add puts the chosen files into the
' project list that matches the selected tree node, and the tree is then rebuilt from the project.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Resources
Imports System.Runtime.InteropServices
Imports EDSL.Controls.Tree
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports NPOData
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        spltMain.Panel2Collapsed = True
        ' Any failure writing these HKEY_CLASSES_ROOT keys, such as lacking rights, is caught and
        ' ignored, so the form still loads.
        Try
            Using k As RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(".npo")
                k.SetValue("", "npo.project", RegistryValueKind.String)
            End Using
            Using k As RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey("npo.project\shell\open\command")
                ' Windows replaces the quoted %l with the opened file's path and passes it as the
                ' first argument, which the check below reads.
                k.SetValue("", Application.ExecutablePath & " ""%l"" ", RegistryValueKind.String)
            End Using
            Using k As RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey("npo.project\DefaultIcon")
                ' The ",1" suffix selects the icon at index 1 inside the executable.
                k.SetValue("", Application.ExecutablePath & ",1")
            End Using
        Catch ex As Exception

        End Try
        SaveToolStripMenuItem.Enabled = False

        If My.Application.CommandLineArgs.Count = 0 Then
        Else
            OpenProject(My.Application.CommandLineArgs.Item(0))
        End If
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' With no project open there is nothing to save or close.
        If myProject Is Nothing Then Exit Sub
        If myProject.ObjectSpaceHasChanges Then
            ' The two button styles add up to 3, the Yes/No/Cancel set, so the answer is Yes, No
            ' or Cancel.
            Select Case MsgBox(rm.GetString("STR_SaveChangesToProjectBeforeClosing"), MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, rm.GetString("LBL_Tas901Studio"))
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
                Case MsgBoxResult.Yes
                    myProject.SaveProject(True)
                Case MsgBoxResult.No
                    ''CONTINUE ON
                Case Else
                    'shouldn't be here
            End Select
        End If
        ' Reached after Yes or No; Cancel exits above and keeps the form open.
        myProject.CloseProject()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ShowNewDialog()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ShowOpenDialog()
    End Sub

    Private Sub NewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewToolStripMenuItem.Click, tsNew.Click
        ShowNewDialog()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click, tsOpen.Click
        ShowOpenDialog()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click, tsSave.Click
        ' An invalid object space is not saved, but the file list is still rebuilt.
        If myProject.isObjectSpaceValid Then
            myProject.SaveProject(True)
        End If
        PopulateFileList()

    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub AddToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddToolStripMenuItem.Click, tsAdd.Click
        If tvaProject.SelectedNode Is Nothing Then Exit Sub
        Dim initialDirectory$ = ""
        Dim type As NPOType

        ' The dialog starts in the folder of the project file, so a project must already be
        ' loaded.
        OpenFileDialog1.InitialDirectory = System.IO.Path.GetDirectoryName(myProject.ProjectFile.FilePath)
        OpenFileDialog1.Filter = FmtStr("FMT_TasFilesFilter", "(*.t3d;*.tbd;*.tsd;*.tpd)|*.t3d;*.tbd;*.tsd;*.tpd")
        OpenFileDialog1.Multiselect = True
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.FileName = initialDirectory
        Dim list As Collection(Of FileDetails) = Nothing
        ' Select Case True takes the first case that is true. Each case compares the node's inner
        ' Tag with a project collection by reference, so only the group node bound to that exact
        ' collection matches.
        Select Case True
            Case CType(tvaProject.SelectedNode.Tag, Node).Tag Is myProject.ProposedFiles
                list = myProject.ProposedFiles
                type = NPOType.Proposed
            Case CType(tvaProject.SelectedNode.Tag, Node).Tag Is myProject.Baseline0Files
                list = myProject.Baseline0Files
                type = NPOType.Baseline0
            Case CType(tvaProject.SelectedNode.Tag, Node).Tag Is myProject.Baseline90Files
                list = myProject.Baseline90Files
                type = NPOType.Baseline90
            Case CType(tvaProject.SelectedNode.Tag, Node).Tag Is myProject.Baseline180Files
                list = myProject.Baseline180Files
                type = NPOType.Baseline180
            Case CType(tvaProject.SelectedNode.Tag, Node).Tag Is myProject.Baseline270Files
                list = myProject.Baseline270Files
                type = NPOType.Baseline270
            ' A file node carries a FileDetails instead, and its NPOType leads back to the list
            ' that holds it, so adding from a file node adds to that file's group.
            Case Else
                'check if file in list already
                Dim node As Node = CType(tvaProject.SelectedNode.Tag, Node)
                If Not node.Tag Is Nothing AndAlso node.Tag.GetType Is GetType(FileDetails) Then
                    Dim from As FileDetails = CType(node.Tag, FileDetails)
                    type = from.NPOType
                    Select Case type
                        Case NPOType.Proposed
                            list = myProject.ProposedFiles
                        Case NPOType.Baseline0
                            list = myProject.Baseline0Files
                        Case NPOType.Baseline90
                            list = myProject.Baseline90Files
                        Case NPOType.Baseline180
                            list = myProject.Baseline180Files
                        Case NPOType.Baseline270
                            list = myProject.Baseline270Files
                    End Select
                End If
        End Select

        ' If the selection is neither a group nor a file node, no dialog is shown and nothing
        ' changes.
        If list Is Nothing Then Exit Sub
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        For Each s$ In OpenFileDialog1.FileNames
            Dim f As New FileDetails(s)
            f.NPOType = type
            ' The extension keeps its dot, so "C:\p\a.tbd" gives ".tbd".
            Dim ext$ = s.Substring(s.LastIndexOf("."))

            'check to see if there is already a tas file proposed
            Dim tempSim As FileDetails = Nothing
            For Each file As FileDetails In list
                ' A list holds at most one file per extension, except .tsd files, which may
                ' repeat. EndsWith ignores case here, so ".TBD" matches ".tbd".
                If file.FileName.EndsWith(ext, StringComparison.OrdinalIgnoreCase) AndAlso Not file.FileName.EndsWith(".tsd", StringComparison.OrdinalIgnoreCase) Then
                    'switched to checking the file name because it's easier (revit seems to pass relative paths)
                    tempSim = file
                    Exit For
                End If
            Next
            ' Each selected file is checked against the list as it stands at that moment,
            ' including files added earlier in this loop. For example, picking a.tbd and b.tbd for
            ' an empty list adds a.tbd and then asks about replacing it with b.tbd.
            If tempSim IsNot Nothing Then
                If MsgBox(rm.GetString("STR_AFileOfThatTypeIsAlreadyPresentEtc") & vbNewLine & vbNewLine & s,
                          MsgBoxStyle.YesNo, rm.GetString("LBL_Tas901Studio")) <> MsgBoxResult.Yes Then
                    ' Declining skips only this file; the other selected files are still
                    ' processed.
                    Continue For
                Else
                    ' Only the first matching file found is removed before the new one is added.
                    list.Remove(tempSim)
                End If
            End If
            list.Add(f)
        Next

        ' The tree is rebuilt from the project lists so the new entries appear.
        PopulateFileList()
        tvaProject.Refresh()
    End Sub

End Class
