''' <summary>
''' Dialog listing the processes handed to the constructor, either as holders of a lock on strFile
''' (when bFile is true) or as running processes that may disrupt generation, each shown checked
''' with name, start time and whether it has a main window. Load starts tmrTimeout; each tick lowers
''' timerVal from 60, and SetTimer shows the count or, at zero, silently kills checked processes,
''' sets DialogResult to OK and closes. Button1 kills checked processes, reporting each failure;
''' killed entries leave the list, failed ones stay. In file mode with no processes, the list and
''' Button1 are disabled but the countdown still runs.
''' </summary>
Public Class DEPRECATED_frmProcesses
    Private bFileField As Boolean
    Private strFileField As String
    Private TasProcesses As List(Of Process)

    ' Default: one minute timeout
    Private timerVal As Integer = 60

    Public Sub New(ByVal procs As List(Of Process), ByVal bFile As Boolean, ByVal strFile As String)
        TasProcesses = procs
        bFileField = bFile
        strFileField = strFile
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmProcesses_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetTimer()

        If bFileField Then
            Me.Text = "Tas File Locked"
            Me.Label1.Text = "The following processes are locking """ & strFileField & """.  This file is required by the studio before generation may progress further.  You may wait for it to be closed by clicking 'continue', cancel all tasks, or kill the processes and continue."
            If TasProcesses.Count = 0 Then
                Me.lstProcs.Enabled = False
                Me.Button1.Enabled = False
                Me.Label1.Text = """" & strFileField & """ is currently locked.  The process which is currently locking the file could not be identified as being executed from the local machine, therefore the file may be being accessed from another machine on your network.  This lock must be relinquished before generation can continue.  Click 'continue' to attempt to carry on, or 'cancel' to abort tasks."
                tmrTimeout.Start()
                Exit Sub
            End If
        Else
            Me.Text = "Tas Processes Detected"
            Me.Label1.Text = "The following Tas processes were detected as still running.  They could possibly cause one or more generation stages to fail if they are not terminated."
        End If
        Me.Label1.Text += " If no option is chosen after 60 seconds, the dialog will automatically kill processes and continue."
        Me.lstProcs.Items.Clear()
        For Each p As Process In TasProcesses
            Dim lvi As New ListViewItem(p.ProcessName)
            Dim bGUI As Boolean = False
            If p.MainWindowHandle.ToInt32 > 0 Then
                bGUI = True
            End If
            lvi.ImageKey = p.ProcessName
            lvi.SubItems.Add(p.StartTime.ToString)
            lvi.SubItems.Add(bGUI)
            lvi.Tag = p
            lvi.Checked = True

            Me.lstProcs.Items.Add(lvi)
        Next

        tmrTimeout.Start()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DoKill(True)
    End Sub

    Private Sub DoKill(Optional showErrors As Boolean = False)
        ' We should remove the process from the list as well... but if the user clicks kill, and it fails due to security, we want to inform them that it will carry on being executed.
        Dim count As Integer = Me.lstProcs.Items.Count - 1
        For i As Integer = count To 0 Step -1
            Dim li As ListViewItem = Me.lstProcs.Items.Item(i)

            If li.Checked Then
                Dim p As Process = li.Tag
                Try
                    p.Kill()
                    Me.lstProcs.Items.Remove(li)
                    count = count - 1
                Catch ex As Exception
                    If showErrors Then MsgBox(p.ProcessName & " failed to terminate: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
                End Try
            End If
        Next
    End Sub

    Private Sub tmrTimeout_Tick(sender As Object, e As EventArgs) Handles tmrTimeout.Tick
        timerVal -= 1
        SetTimer()
    End Sub

    Private Sub SetTimer()
        If timerVal <= 0 Then
            DoKill(False)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            Me.lblTimeout.Text = "Timeout in: " & timerVal.ToString
        End If
    End Sub
End Class
