Imports System.Threading
Imports TasPeerWCFComm

''' <summary>
''' Start of the worker tray program: one instance per user, the tray context, and the workers it runs.
''' </summary>
Module LaunchApp
    ''' <summary>The workers running in this program, by their id.</summary>
    Public workers As New Dictionary(Of Guid, Worker)
    ''' <summary>The UI thread's context, where the daylight progress windows are made.</summary>
    Public SyncContext As SynchronizationContext
    Private instanceMutex As Mutex

    Public Sub Main()
        Application.EnableVisualStyles()
        Dim createdNew As Boolean = False
        Try
            instanceMutex = New Mutex(True, "TasWorkerPeerApplication_" & Environment.UserName, createdNew)
        Catch ex As Exception
            MessageBox.Show(My.Resources.str_ErrCheckAlreadyRunning & vbCrLf & ex.Message, My.Resources.App_Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        If Not createdNew Then
            MessageBox.Show(My.Resources.str_Another_Instance_Running, My.Resources.App_Name, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        AddHandler Application.ThreadException, Sub(s, e) logger.getLog.addEntry(My.Resources.str_Unhandled_Exception & vbCrLf & e.Exception.ToString, EventLogEntryType.Error, 99)

        SyncContext = New WindowsFormsSynchronizationContext()
        Application.Run(New AppContext())
        instanceMutex.ReleaseMutex()
    End Sub

    ''' <summary>Starts or stops workers until count of them run.</summary>
    Public Sub SetWorkerCount(ByVal count As Integer)
        Do While workers.Count < count
            Dim w As New Worker()
            w.Start()
            workers.Add(w.GUID, w)
        Loop
        Do While workers.Count > count
            Dim w As Worker = workers.Values.Last()
            w.Stop()
            workers.Remove(w.GUID)
        Loop
    End Sub
End Module
