' Drives the tray menu's commands through their dialogs, using a timer that polls the open forms
' and answers them as a user would, then checks the worker count, stored settings, encryption key
' and job counts that result. The constructor sets the worker setting to one before building the
' context, and Dispose drops the worker count to zero before disposing it. Each message box's
' caption is added to seen, so assertions can confirm which warnings appeared and how often.
Imports TasPeerWCFComm
Imports TasPeerWCFComm.TasPeerWCFComm.FileTransfers
Imports WorkerPeerApplication

' The tray menu's dialogs, answered as a user would.
Public Class TrayTests
    Implements IDisposable

    Private ReadOnly ctx As AppContext
    Private ReadOnly seen As New List(Of String)

    Public Sub New()
        ' The first test expects exactly one worker straight after construction, so the setting is
        ' fixed before the context is built.
        Settings.getSettings().NumberWorkers = 1
        ctx = New AppContext()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Workers are brought down to zero before the context goes, so no worker from this test is
        ' left running into the next.
        LaunchApp.SetWorkerCount(0)
        ctx.Dispose()
    End Sub

    ''' <summary>Runs action while each dialog that opens is handed to answer; a message box's text is kept in seen
    ''' and it is answered with messageAnswer.</summary>
    Private Sub WithDialogs(action As Action, answer As Action(Of Form), Optional messageAnswer As String = "OK")
        ' The tick reaches the handler through the message loop that a modal dialog runs, so it
        ' keeps firing every 100 ms while action is blocked inside that dialog.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim forms = Application.OpenForms.Cast(Of Form)().ToList()
                ' A form is taken to be a message box when its class is nested inside MessageBox.
                Dim messages = forms.Where(Function(f) f.GetType().DeclaringType Is GetType(MessageBox)).ToList()
                For Each f In messages
                    seen.Add(f.Text)
                    ' Accelerator marks are stripped so "&Yes" matches "Yes"; when no button
                    ' matches, the box is closed instead.
                    Dim b = f.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = messageAnswer)
                    f.BeginInvoke(Sub() If b IsNot Nothing Then b.PerformClick() Else f.Close())
                Next
                ' Other dialogs are answered only on a tick with no message box, so a warning is
                ' settled before the next answer is given.
                If messages.Count = 0 Then
                    ' answered after this tick returns, so a message the answer raises is seen by the next tick
                    For Each f In forms.Where(Function(x) TypeOf x Is frmSetNumWorkers OrElse TypeOf x Is frmEncryptionKey OrElse TypeOf x Is PopupForm)
                        f.BeginInvoke(Sub() answer(f))
                    Next
                End If
            End Sub
        timer.Start()
        ' Runs synchronously; the timer stops once action returns, after every dialog it opened
        ' has closed.
        action()
        timer.Stop()
    End Sub

    Private Shared Sub QueueJob(w As Worker)
        ' A temporary file stands as the model and the item is encrypted with the current key and
        ' addressed to the worker's own GUID, so the worker accepts and queues it and counts as
        ' busy.
        Dim item As New TasPeerWCFComm.TasPeerWCFComm.WorkItem With {.WorkItemId = Guid.NewGuid(), .WorkType = "1", .PathT3D = New DynFilePath(Path.GetTempFileName())}
        item.Encrypt(EncryptionKey.getKey())
        CType(w, TasPeerWCFComm.TasPeerWCFComm.IWorker).DoWork(w.GUID, item)
    End Sub

    <Fact>
    Public Sub NumWorkers_StartsTheChosenCountAndStoresIt_AskingFirstWhenBusyOnesWouldStop()
        Assert.Equal(1, LaunchApp.workers.Count)
        WithDialogs(AddressOf ctx.SetNumWorkers,
                    Sub(f)
                        ' Index 2 picks the third entry, which gives the three workers asserted
                        ' below; index 0 gives one.
                        CType(f.Controls.Find("cbxNumWorkers", True)(0), ComboBox).SelectedIndex = 2
                        CType(f.Controls.Find("btnSet", True)(0), Button).PerformClick()
                    End Sub)
        Assert.Equal(3, LaunchApp.workers.Count)
        Assert.Equal(3, Settings.getSettings().NumberWorkers)

        ' With a job queued, cutting to one worker would stop a busy worker, so the dialog raises
        ' "Workers busy" first.
        QueueJob(LaunchApp.workers.Values.First())
        Dim setOne As Action(Of Form) = Sub(f)
                                             CType(f.Controls.Find("cbxNumWorkers", True)(0), ComboBox).SelectedIndex = 0
                                             CType(f.Controls.Find("btnSet", True)(0), Button).PerformClick()
                                         End Sub
        ' Answering No leaves the three workers running.
        WithDialogs(AddressOf ctx.SetNumWorkers, setOne, "No")
        Assert.Contains("Workers busy", seen)
        Assert.Equal(3, LaunchApp.workers.Count)
        WithDialogs(AddressOf ctx.SetNumWorkers, setOne, "Yes")
        Assert.Equal(1, LaunchApp.workers.Count)
        Assert.Equal(1, Settings.getSettings().NumberWorkers)
    End Sub

    <Fact>
    Public Sub SecurityKey_RefusesAShortOrSpacedKeyAndStoresASuitableOne()
        Dim before = EncryptionKey.getKey()
        ' "ab c" contains a space and "k3y1" is only four characters; each raises "Unsuitable key"
        ' and leaves the stored key unchanged.
        For Each key In {"ab c", "k3y1"}
            WithDialogs(AddressOf ctx.SetSecurityKey,
                        Sub(f)
                            CType(f.Controls.Find("tbxKey", True)(0), TextBox).Text = key
                            CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                        End Sub)
        Next
        Assert.Equal(2, seen.FindAll(Function(t) t = "Unsuitable key").Count)
        Assert.Equal(before, EncryptionKey.getKey())

        WithDialogs(AddressOf ctx.SetSecurityKey,
                    Sub(f)
                        ' An eight-character key without spaces is accepted and stored.
                        CType(f.Controls.Find("tbxKey", True)(0), TextBox).Text = "k3y12345"
                        CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                    End Sub)
        Assert.Equal("k3y12345", EncryptionKey.getKey())
    End Sub

    <Fact>
    Public Sub SelfTests_ListEachTestTickedWhenItPassed()
        Dim items As New List(Of String)
        Dim ticked As Integer = -1
        Dim result As String = Nothing
        WithDialogs(AddressOf OtherMethods.ShowDialog,
                    Sub(f)
                        Dim p = CType(f, PopupForm)
                        items = p.lstTests.Items.Cast(Of String)().ToList()
                        ticked = p.lstTests.CheckedItems.Count
                        result = p.lblResult.Text
                        p.btnCancel.PerformClick()
                    End Sub)
        ' The part of each entry before the colon names a self test, and exactly these two are
        ' expected, in this order.
        Assert.Equal({"IPV6Check", "QueryClouds"}, items.Select(Function(s) s.Split(":"c)(0)))
        ' The label reads "Tests passed" only when both entries are ticked.
        Assert.Equal(If(ticked = 2, "Tests passed", "The self tests found a problem. The following problems were identified:"), result)
    End Sub

    <Fact>
    Public Sub Exit_AsksWhileWorkersHaveJobsAndStopsThemWhenConfirmed()
        Dim w = LaunchApp.workers.Values.First()
        QueueJob(w)
        ' Exit raises only message boxes here, so no form answer is supplied; No keeps the queued
        ' job.
        WithDialogs(Sub() OtherMethods.ExitApplication(False), Nothing, "No")
        Assert.Contains("Worker busy", seen)
        Assert.Equal(1, w.totalJobCount)
        WithDialogs(Sub() OtherMethods.ExitApplication(False), Nothing, "Yes")
        ' Confirming the exit stops the worker, clearing its job.
        Assert.Equal(0, w.totalJobCount)
        Application.DoEvents() ' takes the exit's quit message, so later dialogs on this thread run

    End Sub
End Class
