Imports TasPeerWCFComm
Imports TasPeerWCFComm.TasPeerWCFComm

''' <summary>
''' The tray icon and its menu: status of the workers, number of workers, security key, self tests, exit.
''' </summary>
Public Class AppContext
    Inherits ApplicationContext

    Private WithEvents trayIcon As NotifyIcon
    Private trayMenu As ContextMenuStrip
    Private keyForm As frmEncryptionKey = Nothing

    Public Sub New()
        trayMenu = New ContextMenuStrip()
        trayMenu.Items.Add(My.Resources.str_Status, Nothing, Sub() MessageBox.Show(StatusText(), My.Resources.App_Name))
        trayMenu.Items.Add(My.Resources.Num_Workers, Nothing, Sub() SetNumWorkers())
        trayMenu.Items.Add(My.Resources.str_Security_Key, My.Resources.key.ToBitmap(), Sub() SetSecurityKey())
        trayMenu.Items.Add(My.Resources.str_Troubleshoot, Nothing, Sub() OtherMethods.ShowDialog())
        trayMenu.Items.Add(My.Resources.str_Exit, Nothing, Sub() OtherMethods.ExitApplication(False))
        trayIcon = New NotifyIcon() With {.Icon = My.Resources.TrayIcon, .Text = My.Resources.App_Name, .ContextMenuStrip = trayMenu, .Visible = True}
        AddHandler EncryptionKey.KeyChanged, AddressOf KeyChanged

        LaunchApp.SetWorkerCount(Settings.getSettings().NumberWorkers)
    End Sub

    ''' <summary>One line per worker: its state, its job count and who sent the jobs.</summary>
    Public Function StatusText() As String
        Dim lines As New List(Of String)
        Dim n As Integer = 0
        For Each w As Worker In LaunchApp.workers.Values
            n += 1
            Dim jobs As String = If(w.totalJobCount = 0, My.Resources.str_NoJobs, w.totalJobCount.ToString() & " " & My.Resources.str_Senders & ": " & w.Senders)
            lines.Add(My.Resources.str_Worker & " " & n & " " & My.Resources.str_Status & ": " & CType(w.State, WorkerState).ToString() & ", " & jobs)
        Next
        Return String.Join(vbCrLf, lines)
    End Function

    ''' <summary>Asks for the number of workers, stores it and starts or stops workers to fit.</summary>
    Public Sub SetNumWorkers()
        Dim numWorkers As Integer
        Using f As New frmSetNumWorkers()
            If f.ShowDialog() <> DialogResult.OK Then Exit Sub
            numWorkers = f.NumWorkers
        End Using
        If numWorkers < LaunchApp.workers.Count AndAlso LaunchApp.workers.Values.Any(Function(w) w.totalJobCount > 0) Then
            If MessageBox.Show(My.Resources.str_Busy_Workers_Msg, My.Resources.str_Busy_Workers_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Exit Sub
            End If
        End If
        Settings.getSettings().NumberWorkers = numWorkers
        LaunchApp.SetWorkerCount(numWorkers)
    End Sub

    Public Sub SetSecurityKey()
        keyForm = New frmEncryptionKey(Me)
        keyForm.ShowDialog()
        keyForm.Dispose()
        keyForm = Nothing
    End Sub

    ''' <summary>Called by the key dialog when OK is pressed on a suitable key: stores a changed key.</summary>
    Public Sub SetSecurityKeyCallback()
        Dim newKey As String = keyForm.NewKey
        If newKey IsNot Nothing Then
            EncryptionKey.setKey(newKey)
            EncryptionKey.ForceUpdate()
        End If
    End Sub

    Private Sub KeyChanged()
        trayIcon.ShowBalloonTip(3000, My.Resources.str_Security_Key, My.Resources.str_Encryption_Bubble_text, ToolTipIcon.Info)
    End Sub

    Protected Overrides Sub ExitThreadCore()
        RemoveHandler EncryptionKey.KeyChanged, AddressOf KeyChanged
        trayIcon.Visible = False
        trayIcon.Dispose()
        MyBase.ExitThreadCore()
    End Sub
End Class
