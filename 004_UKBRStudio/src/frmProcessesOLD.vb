Imports System.Collections.ObjectModel
Imports System.Diagnostics

Public Class frmProcessesOLD
    Private bFileField As Boolean
    Private strFileField As String

    Private TasProcesses As Collection(Of Process)

    Sub New(ByVal procs As Collection(Of Process), ByVal bFile As Boolean, ByVal strFile As String)
        TasProcesses = procs
        bFileField = bFile
        strFileField = strFile
        InitializeComponent()
    End Sub

    Private Sub frmProcesses_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If bFileField Then
            Me.Text = "Tas File Locked"
            Label1.Text = "The following processes are locking """ & strFileField & """.  This file is required by the studio before generation may progress further.  You may wait for it to be closed by clicking 'continue', cancel all tasks, or kill the processes and continue."
        Else
            Me.Text = "Tas Processes Detected"
            Label1.Text = "The following Tas processes were detected as still running.  They could possibly cause one or more generation stages to fail if they are not terminated."
        End If

        'Clear anything that was added during the designer
        lstProcs.Items.Clear()

        'Fill the List using the Tas Collection
        For Each proc As Process In TasProcesses
            Dim newItem As New ListViewItem(proc.ProcessName)
            Dim bCtrl As Boolean = False
            ' A process with a main window is shown as user controlled.
            If proc.MainWindowHandle.ToInt32 > 0 Then
                bCtrl = True
            End If

            ' The process name must match an ImageList key to get an icon.
            newItem.ImageKey = proc.ProcessName
            newItem.SubItems.Add(proc.StartTime.ToString)
            newItem.SubItems.Add(CStr(bCtrl))
            ' Kill reads the process back from Tag.
            newItem.Tag = proc
            ' Every process starts checked, so Kill ends all of them unless the user unchecks
            ' some.
            newItem.Checked = True
            lstProcs.Items.Add(newItem)
        Next
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'Loop Throught the checked items and kill
        For i As Integer = 0 To lstProcs.Items.Count - 1
            ' The For bound is read once, but killed items are removed from the list, so this
            ' stops once the index passes the shortened count.
            If i >= lstProcs.Items.Count Then
                Exit For
            End If
            Dim strItem As ListViewItem = lstProcs.Items(i)

            If strItem.Checked = True Then
                Dim proc As Process = CType(strItem.Tag, Process)

                Try
                    proc.Kill()
                    ' Only items whose process was killed are removed; a failed kill leaves its
                    ' item listed and still checked.
                    lstProcs.Items.Remove(strItem)
                    'bugfix: have to lower i because we're removing from a list that we're currently looping through and technically shortening it.
                    'Addresses a bug where the last repeated process would not be killed.
                    i -= 1
                Catch ex As Exception
                    MsgBox(proc.ProcessName & " failed to terminate: " & ex.Message)
                End Try
            End If
        Next
    End Sub
End Class
