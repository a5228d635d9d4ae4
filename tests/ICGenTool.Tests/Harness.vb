Imports System.Collections
Imports System.Reflection
Imports ICGenTool

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Makes the small TBD the tests start from, runs the plug-in as the host does, and answers its
''' windows (import options, day types, message boxes, file dialogs) from a timer on the UI thread.
''' </summary>
Friend Module Harness

    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "ICGenToolTests")

    ''' <summary>Two zones, two day types, an office IC for weekdays and an "Office hours" schedule.</summary>
    Public Function MakeTbd(name As String) As String
        IO.Directory.CreateDirectory(Dir)
        Dim file As String = Path.Combine(Dir, name & ".tbd")
        Dim doc As New TBD.TBDDocument()
        doc.create(file)
        Dim b As TBD.Building = doc.Building
        Dim weekday As TBD.dayType = b.GetCalendar().dayTypes(1) : weekday.name = "Weekday"
        Dim weekend As TBD.dayType = b.GetCalendar().dayTypes(2) : weekend.name = "Weekend"
        Dim office As TBD.zone = b.AddZone() : office.name = "Office" : office.floorArea = 100 : office.volume = 300
        Dim store As TBD.zone = b.AddZone() : store.name = "Store" : store.floorArea = 50 : store.volume = 150

        Dim sched As TBD.schedule = b.AddSchedule() : sched.name = "Office hours"
        For h As Integer = 8 To 19 : sched.values(h) = 1 : Next

        Dim ic As TBD.InternalCondition = b.AddIC(Nothing)
        ic.name = "Office IC"
        ic.SetDayType(weekday, True)
        Dim ig As TBD.InternalGain = ic.GetInternalGain()
        ig.personGain = 130
        ig.GetProfile(TBD.ProfilePurposes.occupancyRate).factor = 7.5F
        ig.GetProfile(TBD.ProfilePurposes.occupancyRate).value = 1
        ig.GetProfile(TBD.ProfilePurposes.occupancyRate).schedule = sched
        ig.GetProfile(TBD.ProfilePurposes.occupantLatentGain).factor = 5.5F
        ig.GetProfile(TBD.ProfilePurposes.occupantLatentGain).value = 1
        ig.GetProfile(TBD.ProfilePurposes.occupantLatentGain).schedule = sched
        Dim heat As TBD.profile = ic.GetThermostat().GetProfile(TBD.thermostatPurposes.heating)
        heat.value = 21 : heat.setbackValue = -50 : heat.schedule = sched
        ic.GetThermostat().GetProfile(TBD.thermostatPurposes.cooling).value = 150
        office.AssignIC(ic, True)
        doc.save()
        Return file
    End Function

    Public Function Open(file As String) As TBD.TBDDocument
        Dim doc As New TBD.TBDDocument()
        Assert.True(doc.open(file))
        Return doc
    End Function

    ''' <summary>The text of every message box the run showed.</summary>
    Public Messages As New List(Of String)

    ''' <summary>
    ''' Runs SetPointer and RunICGenTool on doc. onForm gets every open window on each tick, after the
    ''' message boxes are answered (first button); it returns nothing and acts once per window as it wants.
    ''' </summary>
    Public Sub RunPlugin(doc As TBD.TBDDocument, profilesPath As String, onForm As Action(Of Form))
        Dim failure As Exception = Nothing
        Dim done As New Threading.ManualResetEvent(False)
        uiWork.Add(Sub()
                       Try
                           RunOnUiThread(doc, profilesPath, onForm)
                       Catch ex As Exception
                           failure = ex
                       End Try
                       done.Set()
                   End Sub)
        done.WaitOne()
        If failure IsNot Nothing Then Throw New Exception("plug-in run failed", failure)
    End Sub

    ''' <summary>Runs work on the UI thread (forms made outside a plug-in run).</summary>
    Public Sub OnUi(work As Action)
        Dim failure As Exception = Nothing
        Dim done As New Threading.ManualResetEvent(False)
        uiWork.Add(Sub()
                       Try
                           work()
                       Catch ex As Exception
                           failure = ex
                       End Try
                       done.Set()
                   End Sub)
        done.WaitOne()
        If failure IsNot Nothing Then Throw New Exception("UI work failed", failure)
    End Sub

    ' One STA thread runs every plug-in window of the test run, as the host's UI thread would.
    Private ReadOnly uiWork As New Concurrent.BlockingCollection(Of Action)
    Private ReadOnly uiThread As Threading.Thread = StartUiThread()

    Private Function StartUiThread() As Threading.Thread
        Dim t As New Threading.Thread(Sub()
                                          For Each work As Action In uiWork.GetConsumingEnumerable()
                                              work()
                                          Next
                                      End Sub)
        t.IsBackground = True
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        Return t
    End Function

    Private Sub RunOnUiThread(doc As TBD.TBDDocument, profilesPath As String, onForm As Action(Of Form))
        Messages.Clear()
        Dim failure As Exception = Nothing
        Dim started As DateTime = DateTime.Now
        Dim tmr As New Timer() With {.Interval = 40}
        AddHandler tmr.Tick,
            Sub()
                Try
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If f.GetType().Name = "MessageBoxForm" Then
                            If f.Visible Then
                                Messages.Add(CStr(GetField(f, "msgbox_text")))
                                CType(GetField(f, "buttons"), Button())(0).PerformClick()
                            End If
                        ElseIf f.Visible Then
                            onForm(f)
                        End If
                    Next
                Catch ex As Exception
                    failure = If(failure, ex)
                End Try
                If (failure IsNot Nothing OrElse (DateTime.Now - started).TotalSeconds > 60) AndAlso modMisc.theMainForm IsNot Nothing Then
                    failure = If(failure, New TimeoutException("plug-in run did not finish"))
                    For Each f As Form In Application.OpenForms.Cast(Of Form).Reverse().ToList()
                        f.Close()
                    Next
                End If
            End Sub
        ' as the host's UI thread: the generator's progress and completion come back to this thread
        Dim keepContext = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        tmr.Start()
        Try
            Dim app As New ICGenApp()
            app.SetPointer(doc, profilesPath, False)
            app.RunICGenTool()
        Finally
            tmr.Stop()
            tmr.Dispose()
            Threading.SynchronizationContext.SetSynchronizationContext(keepContext)
        End Try
        If failure IsNot Nothing Then Throw New Exception("UI script failed", failure)
    End Sub

    ''' <summary>Answers the import window: dayIndex -1 = do not import, else the combo entry.</summary>
    Public Sub AnswerImport(f As frmImport, dayIndex As Integer, mzic As Boolean, sectionJ As Boolean)
        If dayIndex < 0 Then
            f.rbNo.Checked = True
        Else
            f.rbYes.Checked = True
            f.comboDays.SelectedIndex = dayIndex
        End If
        f.radioNewICs.Checked = mzic
        f.radioOneICperZone.Checked = Not mzic
        f.checkBoxSectionJ.Checked = sectionJ
        f.btnOK.PerformClick()
    End Sub

    ''' <summary>Answers a file dialog of the plug-in with fileName, as a user typing it and pressing Save/Open.</summary>
    Public Sub AnswerFileDialog(dlg As FileDialog, fileName As String)
        CType(GetField(dlg, "fileNameComboBox"), ComboBox).Text = fileName
        CType(GetField(dlg, "openSaveButton"), Button).PerformClick()
    End Sub

    Public Function IsFileDialogOf(f As Form, dlg As FileDialog) As Boolean
        Return GetField(dlg, "form") Is f
    End Function

    ''' <summary>Clicks after the timer tick returns: a window the click opens modally is then answered by later ticks.</summary>
    Public Sub ClickLater(btn As Button)
        btn.BeginInvoke(New MethodInvoker(AddressOf btn.PerformClick))
    End Sub

    Public Function GetField(target As Object, name As String) As Object
        Dim t As Type = target.GetType()
        While t IsNot Nothing
            Dim fi As FieldInfo = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If fi IsNot Nothing Then Return fi.GetValue(target)
            t = t.BaseType
        End While
        Throw New MissingFieldException(target.GetType().Name, name)
    End Function

    Public Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    Public Function Zone(doc As TBD.TBDDocument, name As String) As TBD.zone
        Dim i As Integer = 0
        While doc.Building.GetZone(i) IsNot Nothing
            If doc.Building.GetZone(i).name = name Then Return doc.Building.GetZone(i)
            i += 1
        End While
        Return Nothing
    End Function

    Public Function ZoneRows(frm As frmMain) As List(Of ZoneIC)
        Return frm.zoneDataList.Cast(Of ZoneIC).ToList()
    End Function

    Public Function ProfForm(frm As frmMain, fieldName As String) As frmHrlyProf
        Return CType(GetField(frm, fieldName), frmHrlyProf)
    End Function
End Module
