' Builds a TPD document from the in-memory Model on a chain of BackgroundWorkers and posts each
' stage to a host window. PerformTask starts the create worker, which takes the host's active
' document or creates a new file. Its completed handler then calls TSDImport, which starts one
' import worker per TSD and, once the index passes the last TSD, the generation worker.
' PerformGenTask exports design conditions, fuel sources, plant groups, circuits, systems,
' schedules and surfaces into one plant room, lays components out on a grid, and saves a newly
' created file. The workers share tpdDoc and the isCancelled flag: AbortTask sets the flag and
' requests cancellation, and each worker honours it at its next checkpoint by releasing the
' document and posting MSG_COMPLETE with -1.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Collections.ObjectModel

''' <summary>
''' Kept out of COM. One instance drives one creation run. isCancelled is never cleared once set, so
''' after an abort or a failure, a later PerformTask on the same instance stops at
''' CreateTaskComplete.
''' </summary>
<ComVisible(False)>
Public Class TPDCreationObject

#Region " Conastants "
    ''' <summary>
    ''' Values posted as wparam to the target window. lparam is 0, except -1 for MSG_COMPLETE
    ''' after an abort or a failure and the system index for MSG_SETUPSYSTEM.
    ''' </summary>
    Public Const MSG_STARTING As Integer = 1000
    Public Const MSG_FILECREATED As Integer = 1001
    Public Const MSG_IMPORTINGTSD As Integer = 1002
    Public Const MSG_SCHEDULING As Integer = 1003
    Public Const MSG_SETUPSYSTEM As Integer = 1004
    Public Const MSG_SAVING As Integer = 1005
    Public Const MSG_COMPLETE As Integer = 1006
    ''' <summary>
    ''' MSG_DC through MSG_FUELGRP mark stages of PerformGenTask. MSG_FUELGRP is posted between the
    ''' electrical and renewables stages, not in numeric order.
    ''' </summary>
    Public Const MSG_DC As Integer = 1007
    Public Const MSG_FUEL As Integer = 1008
    Public Const MSG_ELEC As Integer = 1009
    Public Const MSG_RENEW As Integer = 1010
    Public Const MSG_HEAT As Integer = 1011
    Public Const MSG_DHW As Integer = 1012
    Public Const MSG_COOL As Integer = 1013
    Public Const MSG_AIR As Integer = 1014
    Public Const MSG_WATER As Integer = 1015
    Public Const MSG_FUELGRP As Integer = 1016
#End Region

#Region " Private Member Data "
    Private msgCtrl As Form
    ''' <summary>
    ''' Window handle held as an Integer. 0 means no window, which silences ReportProgress.
    ''' </summary>
    Private _messageTarget As Integer
    ''' <summary>
    ''' Each worker is replaced by a new BackgroundWorker per run or per TSD. WithEvents lets the
    ''' Handles clauses attach to whichever worker is currently assigned.
    ''' </summary>
    WithEvents _createThread As BackgroundWorker
    WithEvents _tsdThread As BackgroundWorker
    WithEvents _genThread As BackgroundWorker
    Private modelfield As Model
    ''' <summary>
    ''' Index of the next entry of modelfield.TSDs to import. CreateTaskComplete resets it to 0 and
    ''' TSDImport advances it.
    ''' </summary>
    Private tsdImportIndex As Integer
    ''' <summary>
    ''' Abort flag shared by all three workers. It is set by AbortTask and by the create and
    ''' generation error handlers, and is never cleared.
    ''' </summary>
    Private isCancelled As Boolean = False
    ''' <summary>
    ''' The document every stage writes into. The create worker sets it and the import and
    ''' generation workers read it; the generation worker releases and clears it on every exit.
    ''' </summary>
    Private tpdDoc As TPD.TPDDoc
    ''' <summary>
    ''' Source of the localized strings used for stage names and message boxes, and for the names of
    ''' groups and schedules, including the names used to find existing electrical groups.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Delivers a message to the window whose handle is hwnd without user32. The interceptor gets
    ''' first chance. Otherwise the message is built for the control owning the handle and run on
    ''' that control's thread through BeginInvoke, so the worker threads calling ReportProgress
    ''' never touch the window directly. The result is always 1, and ReportProgress ignores it.
    ''' </summary>
    Private Function PostMessage(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        ' Mono has no user32: a message window of the controls library takes the message itself; a control's is
        ' queued to the window's thread and handed to its window target
        If WinMessageInterceptor.Send(New IntPtr(hwnd), wMsg, New IntPtr(wParam), New IntPtr(lParam)) Then Return 1
        Dim target As Control = Control.FromHandle(New IntPtr(hwnd))
        Dim m As Message = Message.Create(target.Handle, wMsg, New IntPtr(wParam), New IntPtr(lParam))
        ' BeginInvoke returns at once. The Message captured by the lambda is dispatched later on
        ' the control's thread, after the worker has already moved on.
        target.BeginInvoke(New MethodInvoker(Sub() target.WindowTarget.OnMessage(m)))
        Return 1
    End Function
#End Region

#Region " Public Properties "
    Public ReadOnly Property TheModel() As Model
        Get
            Return modelfield
        End Get
    End Property
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Without a target window, _messageTarget stays 0, so ReportProgress posts nothing and
    ''' AddTSDData receives 0.
    ''' </summary>
    Public Sub New(ByVal _model As Model)
        MyBase.New()
        modelfield = _model
    End Sub

    ''' <summary>
    ''' _target is a window handle held as an Integer. It receives every progress message and is
    ''' also passed on to AddTSDData.
    ''' </summary>
    Public Sub New(ByVal _target As Integer, ByVal _model As Model)
        MyBase.New()
        _messageTarget = _target
        modelfield = _model
    End Sub
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Only the create worker is started here; each later stage is started from the previous
    ''' stage's completion. Because the field is WithEvents, the Handles clauses attach
    ''' PerformCreateTask and CreateTaskComplete to this new worker.
    ''' </summary>
    Public Sub PerformTask()
        _createThread = New BackgroundWorker
        _createThread.WorkerReportsProgress = True
        _createThread.WorkerSupportsCancellation = True
        _createThread.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' Cancellation is cooperative. The flag is set before CancelAsync, so workers started later
    ''' also see it at their first check. Running workers stop only at their next
    ''' CancellationPending or isCancelled check, so a stage already under way finishes first.
    ''' </summary>
    Public Sub AbortTask()
        isCancelled = True
        If Not _createThread Is Nothing Then
            _createThread.CancelAsync()
        End If
        If Not _tsdThread Is Nothing Then
            _tsdThread.CancelAsync()
        End If
        If Not _genThread Is Nothing Then
            _genThread.CancelAsync()
        End If
    End Sub

    ''' <summary>
    ''' Runs on the create worker. It picks the document and, unless ExistingFile is set, creates
    ''' the file at the model's TPD path. Every exit, including the early Returns and the Catch,
    ''' leads to CreateTaskComplete, which reads isCancelled to decide whether to go on.
    ''' </summary>
    Private Sub PerformCreateTask(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _createThread.DoWork
        'Match this thread to the current culture of the TPDX application
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage)
        Try
            If _createThread.CancellationPending Then
                Return
            End If
            ReportProgress(MSG_STARTING, 0)
            ' The Systems client uses the host's open document, which this class therefore never
            ' releases; every other client gets a fresh document object.
            If (LaunchClient = LaunchClientType.Systems) Then
                tpdDoc = activeDoc
            Else
                tpdDoc = New TPD.TPDDocClass
            End If

            ' Checked again after the document is chosen, so an abort during that step stops
            ' before any file is created.
            If _createThread.CancellationPending Or isCancelled Then
                Return
            End If
            ' With ExistingFile set, Create is skipped and no file is written here; the Save at
            ' the end is skipped on the same flag.
            If Not ExistingFile Then tpdDoc.Create(modelfield.TPDFilePath)

            If _createThread.CancellationPending Or isCancelled Then Return

        Catch ex As Exception
            ' The failure is shown and swallowed. isCancelled makes the completed handler stop
            ' instead of going on to import.
            isCancelled = True
            MsgBox(rm.GetString("LBL_FailedCreatingTPDFile"))
        End Try
    End Sub

    ''' <summary>
    ''' Raised after PerformCreateTask returns, whether it finished, returned early or caught an
    ''' error. No DoWork handler in this class sets e.Cancel, so e.Cancelled stays False and
    ''' isCancelled is what stops the chain. Otherwise the TSD step starts from index 0.
    ''' </summary>
    Private Sub CreateTaskComplete(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles _createThread.RunWorkerCompleted
        If e.Cancelled Or isCancelled Then
            ReportProgress(MSG_COMPLETE, -1)
            Return
        End If
        ReportProgress(MSG_FILECREATED, 0)
        tsdImportIndex = 0
        TSDImport()
    End Sub

    ''' <summary>
    ''' Advances the TSD step by one. With TSDs left, it starts one import worker for
    ''' TSDs(tsdImportIndex) and moves the index on; otherwise it starts the generation worker.
    ''' Within this class it is called only from CreateTaskComplete. Example with two TSDs: calls
    ''' one and two import TSDs(0) and TSDs(1), leaving the index at 2, and call three starts
    ''' PerformGenTask. With no TSDs, the first call goes straight to generation.
    ''' </summary>
    Public Sub TSDImport()
        If tsdImportIndex < modelfield.TSDs.Count Then
            ' _tsdThread here is the worker from the previous call, if any. A cancel requested on
            ' it ends the run with -1 instead of starting the next import.
            If Not _tsdThread Is Nothing Then
                If _tsdThread.CancellationPending Then
                    ReportProgress(MSG_COMPLETE, -1)
                    Return
                End If
            End If
            If isCancelled Then
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            _tsdThread = New BackgroundWorker
            _tsdThread.WorkerReportsProgress = True
            _tsdThread.WorkerSupportsCancellation = True
            ' The TSD entry reaches the worker as e.Argument. The index moves on as soon as the
            ' worker is queued, not when it finishes.
            _tsdThread.RunWorkerAsync(modelfield.TSDs(tsdImportIndex))
            tsdImportIndex += 1
        Else
            ' This branch has no isCancelled check of its own; the generation worker makes one
            ' before its first export stage.
            _genThread = New BackgroundWorker
            _genThread.WorkerReportsProgress = True
            _genThread.WorkerSupportsCancellation = True
            _genThread.RunWorkerAsync()
        End If

    End Sub

    ''' <summary>
    ''' Runs on a TSD worker with the TSD as e.Argument. It waits until the file is free, then
    ''' imports it into the document's energy centre. Any error, including the user declining to
    ''' wait, is shown and swallowed, and isCancelled is left unchanged, so a failed TSD does not
    ''' stop the chain.
    ''' </summary>
    Private Sub PerformTSDImportTask(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _tsdThread.DoWork
        'Match this thread to the current culture of the TPDX application
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage)
        Try
            Dim count As Integer = 0
            While EDSL.Controls.FileAccess.IsFileOpen(e.Argument)
                ' MSG_STARTING is 1000, so each poll sleeps 1000 milliseconds.
                System.Threading.Thread.Sleep(MSG_STARTING)
                count += 1
                ' After ten polls, about ten seconds, the user is asked whether to keep waiting.
                ' Yes restarts the count for another ten polls; No throws, so the Catch below
                ' reports the file as in use.
                If count = 10 Then
                    If MsgBox(rm.GetString("STR_UnableToOpenTSDKeepWaiting"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        count = 0
                    Else
                        Throw New Exception(rm.GetString("LBL_TSDInUseUserCancelledImport"))
                    End If
                End If
            End While

            ReportProgress(MSG_IMPORTINGTSD, 0)
            'import TSD
            tpdDoc.EnergyCentre.AddTSDData(e.Argument, _messageTarget)
        Catch ex As Exception
            MsgBox(String.Format(rm.GetString("FMT_FailedImportingTSDMessage"), ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the generation worker and writes the model into the document stage by stage, then
    ''' saves. It checks for an abort between stages. stepID names the current stage so the final
    ''' Catch can tell the user where it failed. pt is one layout cursor shared by all placed
    ''' components, so each stage continues where the previous one stopped.
    ''' </summary>
    Private Sub PerformGenTask(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _genThread.DoWork
        'Match this thread to the current culture of the TPDX application
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage)
        ' Holds the localized name of the stage in progress. It is set before each stage's work so
        ' that an exception is reported against the right stage.
        Dim stepID As String = ""
        Try
            stepID = rm.GetString("LBL_PreparingObjects")
            Dim plantRoom As TPD.PlantRoom
            ' Layout cursor in plant-room coordinates. Components start at (100,100), step 100 to
            ' the right, and wrap to a new row once X passes 1900.
            Dim pt As New Point(100, 100)
            ' Lowest bottom edge seen so far among variable-size circuits. The waterside stage
            ' wraps rows to this Y instead of a fixed 170 step.
            Dim maxY As Integer = 270
            ReportProgress(MSG_DC, 0)
            'Design conditions
            If _genThread.CancellationPending Or isCancelled Then
                ' Cancel pattern used between stages: release the document (in the Systems client
                ' only detach the host's one), drop the reference, and post MSG_COMPLETE with -1
                ' so the window can tell an abort from success (0).
                If LaunchClient <> LaunchClientType.Systems Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            stepID = rm.GetString("LBL_SettingUpDesignConditions")
            ' Design conditions are exported to the energy centre, not the plant room, so this
            ' happens before the plant room is chosen.
            For Each dc As DesignCondition In modelfield.Plantroom.DesignConditions
                dc.Export(tpdDoc.EnergyCentre)
            Next
            ' When ExistingPlantroom is set it is reused, so later stages add to it and the system
            ' cleanup below works against its systems. Otherwise a new plant room is added.
            If Not ExistingPlantroom Is Nothing Then
                plantRoom = ExistingPlantroom
            Else
                plantRoom = tpdDoc.EnergyCentre.AddPlantRoom()
            End If

            'Fuel Sources

            ReportProgress(MSG_FUEL, 0)
            If _genThread.CancellationPending Or isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            stepID = rm.GetString("LBL_SettingUpFuelSources")
            For Each fs As FuelSource In modelfield.Plantroom.FuelSources
                fs.Export(tpdDoc.EnergyCentre)
            Next

            'Electrical Groups
            ReportProgress(MSG_ELEC, 0)
            stepID = rm.GetString("LBL_SettingUpElectricalCircuits")
            For Each eg As ElecGroup In modelfield.Plantroom.ElectricGroups
                ' Each group is placed at the cursor, then the cursor advances. Example: from
                ' (100,100) the 19th group lands at (1900,100); X becomes 2000 and wraps to
                ' (100,270), so each row holds 19 groups.
                eg.Export(plantRoom).SetPosition(pt.X, pt.Y)
                pt.X += 100
                If pt.X > 1900 Then
                    pt.X = 100
                    pt.Y += 170
                    ' Rows run at Y 100, 270, …, 7920. The wrap after the 47th row gives 8090,
                    ' which ends this loop after 893 groups. Only this loop stops: pt keeps Y
                    ' 8090, and the next stage places its items from there.
                    If pt.Y > 8000 Then
                        Exit For
                    End If

                End If
            Next


            If _genThread.CancellationPending Or isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            ReportProgress(MSG_FUELGRP, 0)
            stepID = rm.GetString("LBL_SettingUpFuelGroups")
            For Each fg As FuelGroup In modelfield.Plantroom.FuelGroups
                ' Fuel groups continue on the same cursor after the electrical groups, with the
                ' same 19-per-row wrap and Y limit.
                fg.Export(plantRoom).SetPosition(pt.X, pt.Y)
                pt.X += 100
                If pt.X > 1900 Then
                    pt.X = 100
                    pt.Y += 170
                    If pt.Y > 8000 Then
                        Exit For
                    End If
                End If
            Next

            'Renewables
            If _genThread.CancellationPending Or isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            ReportProgress(MSG_RENEW, 0)
            stepID = rm.GetString("LBL_SettingUpRenewables")
            For Each renew As Renewable In modelfield.Plantroom.Renewables
                ' Renewable.Export takes the cursor itself and may return Nothing. The cursor
                ' moves only when a component was created, so a skipped renewable leaves its slot
                ' to the next one.
                Dim renewGroup As TPD.PlantComponent = renew.Export(plantRoom, pt)
                If Not renewGroup Is Nothing Then
                    pt.X += 100
                    If pt.X > 1900 Then
                        pt.X = 100
                        pt.Y += 170
                        If pt.Y > 8000 Then
                            Exit For
                        End If
                    End If
                End If
            Next

            'Heating Circuits
            If _genThread.CancellationPending Or isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            ReportProgress(MSG_HEAT, 0)
            stepID = rm.GetString("LBL_SettingUpHeatingCircuits")
            For Each heat As HeatGroup In modelfield.Plantroom.HeatGroups
                ' Heating, refrigerant, DHW and cooling groups are exported without positions, so
                ' they leave the cursor unchanged.
                heat.Export(plantRoom)
            Next

            If _genThread.CancellationPending Or isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            ' Refrigerant circuits post no progress message of their own; they run between
            ' MSG_HEAT and MSG_DHW.
            stepID = rm.GetString("LBL_SettingUpRefrigerantCircuits")
            'Refrigerant Circuits
            For Each refg As RefGroup In modelfield.Plantroom.RefrigerantGroups
                refg.Export(plantRoom)
            Next

            'DHW Circuits
            If _genThread.CancellationPending Or isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            ReportProgress(MSG_DHW, 0)
            stepID = rm.GetString("LBL_SettingUpDHWCircuits")
            For Each dhw As DHWGroup In modelfield.Plantroom.DHWGroups
                dhw.Export(plantRoom)
            Next

            'Cooling Circuits
            If _genThread.CancellationPending Or isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            ReportProgress(MSG_COOL, 0)
            stepID = rm.GetString("LBL_SettingUpCoolingCircuits")
            For Each cool As CoolGroup In modelfield.Plantroom.CoolGroups
                cool.Export(plantRoom)
            Next

            'Systems
            If _genThread.CancellationPending Or isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            ReportProgress(MSG_AIR, 0)
            stepID = rm.GetString("LBL_SettingUpAirsideSystems")

            'Delete existing systems that were solely added for their zones
            Dim sysToDelete As New Collection(Of String)
            For Each z As Zone In modelfield.Zones
                'Find zone groups that correspond to systems that were created solely for the single zone
                If z.ZoneGroups.Count = 1 Then
                    ' Only a zone whose single zone group is a system, and whose own system has a
                    ' type other than sysUnassigned, marks a plant-room system with that zone
                    ' group's GUID for removal.
                    If z.ZoneGroups.First.IsSystem AndAlso z.System IsNot Nothing AndAlso z.System.Type <> SystemType.sysUnassigned Then
                        ' Plant-room systems are indexed from 1 to GetSystemCount.
                        For cntr As Integer = 1 To plantRoom.GetSystemCount
                            Dim s As TPD.System = plantRoom.GetSystem(cntr)
                            If s.GUID = z.ZoneGroups.First.GUID Then
                                If sysToDelete.Contains(s.GUID) = False Then
                                    sysToDelete.Add(s.GUID)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            ' GUIDs are collected first and removed in this second loop, so RemoveSystem does not
            ' change GetSystemCount or the indices while they are still being scanned.
            For Each guid As String In sysToDelete
                plantRoom.RemoveSystem(guid)
            Next

            ' MSG_SETUPSYSTEM carries the 0-based index into modelfield.Systems as lparam. It is
            ' posted for every entry, including null or excluded ones that are not exported.
            For i As Integer = 0 To modelfield.Systems.Count - 1
                ReportProgress(MSG_SETUPSYSTEM, i)
                If modelfield.Systems(i) IsNot Nothing AndAlso Not modelfield.Systems(i).ExcludeFromExport Then
                    modelfield.Systems(i).Export(tpdDoc, plantRoom)
                End If
            Next
            If _genThread.CancellationPending Or isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            ' Outside UKBRStudio, every zone is tied to one lighting and one equipment electrical
            ' group. Groups already in the plant room are reused, matched by their localized
            ' names.
            If LaunchClient <> LaunchClientType.UKBRStudio Then
                Dim lightingGrp As TPD.ElectricalGroup = Nothing
                Dim equipGrp As TPD.ElectricalGroup = Nothing
                ' Components are scanned from 1. A component that cannot be fetched or held as an
                ' ElectricalGroup throws and is skipped. The first match for each name wins, so
                ' later duplicates are ignored.
                For cntr As Integer = 1 To plantRoom.GetComponentCount
                    Dim elecGrp As TPD.ElectricalGroup = Nothing
                    Try
                        elecGrp = plantRoom.GetComponent(cntr)
                    Catch ex As Exception
                        Continue For
                    End Try
                    If elecGrp.Name = rm.GetString("LBL_ElectricalGroupLighting") Then
                        If lightingGrp Is Nothing Then lightingGrp = elecGrp
                    End If
                    If elecGrp.Name = rm.GetString("LBL_ElectricalGroupEquipment") Then
                        If equipGrp Is Nothing Then equipGrp = elecGrp
                    End If
                Next

                ' A missing group is added at the cursor, and X advances by 100 without the row
                ' wrap used above.
                If lightingGrp Is Nothing Then
                    lightingGrp = plantRoom.AddElectricalGroup
                    lightingGrp.Name = rm.GetString("LBL_ElectricalGroupLighting")
                    lightingGrp.SetPosition(pt.X, pt.Y)
                    pt.X += 100
                End If
                If equipGrp Is Nothing Then
                    equipGrp = plantRoom.AddElectricalGroup
                    equipGrp.Name = rm.GetString("LBL_ElectricalGroupEquipment")
                    equipGrp.SetPosition(pt.X, pt.Y)
                    pt.X += 100
                End If
                Dim fs As TPD.FuelSource = Nothing
                ' Finds the first electrical fuel source with any positive cost; Electrical is -1,
                ' the COM True, for an electrical source. The computed cost only decides the
                ' choice and is not stored.
                For cntr As Integer = 1 To tpdDoc.EnergyCentre.GetFuelSourceCount
                    fs = tpdDoc.EnergyCentre.GetFuelSource(cntr)
                    If fs.Electrical = -1 Then
                        '   Determine Highest Cost per kWh
                        Dim hour As Integer
                        Dim peakCost As Single = 0.0!
                        ' The values scanned depend on the tariff type: a peak tariff gives
                        ' PeakCost, an hourly one its 24 values, and any other the 8760 hourly
                        ' values of a year. OffPeakCost is folded in afterwards. Example: hourly
                        ' values all 0 and OffPeakCost 0.08 give 0.08, so that source is chosen.
                        Select Case fs.TimeOfUseType
                            Case TPD.tpdTimeOfUseType.tpdTimeOfUsePeak
                                peakCost = Math.Max(peakCost, fs.PeakCost)
                            Case TPD.tpdTimeOfUseType.tpdTimeOfUseHourly
                                For hour = 1 To 24
                                    peakCost = Math.Max(peakCost, fs.GetHourlyValue(hour))
                                Next
                            Case Else
                                For hour = 1 To 24 * 365
                                    peakCost = Math.Max(peakCost, fs.GetYearlyValue(hour))
                                Next

                        End Select
                        peakCost = Math.Max(peakCost, fs.OffPeakCost)
                        If peakCost > 0.0! Then Exit For
                    End If
                    ' Exit For keeps fs on a match, and every other pass clears it. After the
                    ' loop, fs is Nothing when no electrical source has a positive cost or there
                    ' are no fuel sources.
                    fs = Nothing
                Next
                If Not fs Is Nothing Then
                    ' Slot 1 is filled only when empty, so a fuel source already on a reused group
                    ' is kept.
                    If lightingGrp.GetFuelSource(1) Is Nothing Then
                        lightingGrp.SetFuelSource(1, fs)
                    End If
                    If equipGrp.GetFuelSource(1) Is Nothing Then
                        equipGrp.SetFuelSource(1, fs)
                    End If
                    fs = Nothing
                End If

                ' Equipment goes to electrical group 1 and lighting to group 2 of each zone that
                ' has a TPD object; zones without one are skipped.
                For Each z As Zone In modelfield.Zones
                    If Not z.TPDObject Is Nothing Then
                        z.TPDObject.SetElectricalGroup1(equipGrp)
                        z.TPDObject.SetElectricalGroup2(lightingGrp)
                    End If
                Next
                lightingGrp = Nothing
                equipGrp = Nothing

            End If

            Dim occupancySchedule As TPD.PlantSchedule = Nothing
            Dim systemSchedule As TPD.PlantSchedule = Nothing
            Dim setPointSchedule As TPD.PlantSchedule = Nothing
            Dim zoneSchedule As TPD.PlantSchedule = Nothing

            'New version of code generates: a) a system schedule per system, b) an occupancy schedule, and c) a fan pack fan schedule
            Dim dispVentHeatingSchedule As TPD.PlantSchedule = Nothing
            Dim dispVentCoolingSchedule As TPD.PlantSchedule = Nothing

            ' UKBRStudio lets the plant room generate its own named schedules and then looks them
            ' up by name. Other clients build three shared schedules and assign them by system
            ' type.
            If LaunchClient = LaunchClientType.UKBRStudio Then
                ' Must run before the lookups below. They expect names built from TypeStr, a zone
                ' or system name and a fixed suffix, and TasAssert checks that each lookup found a
                ' schedule.
                plantRoom.GenerateSystemSchedules()

                For Each s As HVACSystem In modelfield.Systems
                    If s IsNot Nothing AndAlso Not s.ExcludeFromExport Then
                        Select Case s.Type
                        'Systems that share Occupancy Schedule are:
                        '   sysCAVRooftop,  sysChilledBeamGrp,    sysChilledCeilingChilledBeam,    sysFancoil, sysMechVent, sysMixedMode
                        '   sysVRF,         sysVRFMechVent,   sysFancoilHeatingOnly,    sysBaseLine1,   sysBaseLine2,    sysBaseline3
                        '   sysBaseline4, sysDisplacementVent, sysFancoilGrp
                            Case SystemType.sysCAVRooftop, SystemType.sysChilledBeamGrp, SystemType.sysChilledCeilingChilledBeam, SystemType.sysFancoil,
                                 SystemType.sysMechVent, SystemType.sysMixedMode, SystemType.sysVRF, SystemType.sysVRFMechVent, SystemType.sysFancoilHeatingOnly,
                                 SystemType.sysBaseline1, SystemType.sysBaseline2, SystemType.sysBaseline3, SystemType.sysBaseline4
                                ' For these types, each member zone has its own occupancy and
                                ' system schedule, named from TypeStr and the member's zone name
                                ' and applied to that member.
                                For Each m As HVACSystemMember In s.Members
                                    Dim occupancySched As TPD.PlantSchedule = tpdDoc.EnergyCentre.GetSchedule(s.TypeStr & " - " & m.Zone.Name & " - Occupancy Schedule")
                                    TasAssert(occupancySched IsNot Nothing)
                                    m.ApplyOccupancySchedule(occupancySched)

                                    'Each system has its own system schedule
                                    Dim systemSched As TPD.PlantSchedule = tpdDoc.EnergyCentre.GetSchedule(s.TypeStr & " - " & m.Zone.Name & " - System Schedule")
                                    TasAssert(systemSched IsNot Nothing)
                                    m.SetOperableHours(systemSched)
                                Next
                        'Systems that share a schedule are:
                        '   sysCAVTerminal, sysCAVReheat,   sysFATVAV,  sysExtractOnly, sysMechVentRecirc,    sysNatVent,
                        '   sysVAV, sysVRFGrpMechVent,  sysBaseline5,   sysBaseline6
                        '   sysBaseline7, sysBaseline8, sysBaseline9,   sysBaseline10
                            Case SystemType.sysCAVTerminal, SystemType.sysCAVReheat, SystemType.sysFATVAV, SystemType.sysExtractOnly,
                                 SystemType.sysMechVentRecirc, SystemType.sysNatVent, SystemType.sysVAV, SystemType.sysVRFGrpMechVent
                                ' For these types, the schedules are per system, named from the
                                ' system name, and applied to the system rather than to its
                                ' members.
                                Dim occupancySched As TPD.PlantSchedule = tpdDoc.EnergyCentre.GetSchedule(s.TypeStr & " - " & s.Name & " - Occupancy Schedule")
                                TasAssert(occupancySched IsNot Nothing)
                                s.ApplyOccupancySchedule(occupancySched)

                                'Each system has its own system schedule
                                Dim systemSched As TPD.PlantSchedule = tpdDoc.EnergyCentre.GetSchedule(s.TypeStr & " - " & s.Name & " - System Schedule")
                                TasAssert(systemSched IsNot Nothing)
                                s.SetOperableHours(systemSched)
                        End Select

                    'Some systems require additional schedules
                        If s.Type = SystemType.sysDisplacementVent Then
                            ' Both schedules are created for the first displacement-vent system
                            ' and shared by all later ones. The FunctionLoads values are passed
                            ' through as they stand.
                            If dispVentHeatingSchedule Is Nothing And dispVentCoolingSchedule Is Nothing Then
                                dispVentHeatingSchedule = plantRoom.GetEnergyCentre().AddSchedule(TPD.tpdScheduleType.SCHT_MULTISTORE)
                                dispVentCoolingSchedule = plantRoom.GetEnergyCentre().AddSchedule(TPD.tpdScheduleType.SCHT_MULTISTORE)
                                dispVentHeatingSchedule.Name = rm.GetString("LBL_DisplacementVentHeatingSchedule")
                                dispVentCoolingSchedule.Name = rm.GetString("LBL_DisplacementVentCoolingSchedule")
                                dispVentHeatingSchedule.FunctionType = TPD.tpdScheduleFunctionType.SCHF_PERIOD
                                dispVentCoolingSchedule.FunctionType = TPD.tpdScheduleFunctionType.SCHF_PERIOD
                                dispVentHeatingSchedule.FunctionLoads = 8
                                dispVentCoolingSchedule.FunctionLoads = 4
                            End If
                            For Each m As sysDisplacementVentMember In s.Members
                                m.HeatingCoil.TPDObject.SetSchedule(dispVentHeatingSchedule)
                                m.CoolingCoil.TPDObject.SetSchedule(dispVentCoolingSchedule)
                            Next
                        End If

                    End If
                Next


            Else
                ' Three shared schedules are created: occupancy and system are period schedules,
                ' and zone is daily. The FunctionLoads values are passed through as they stand.
                occupancySchedule = plantRoom.GetEnergyCentre().AddSchedule(TPD.tpdScheduleType.SCHT_MULTISTORE)
                systemSchedule = plantRoom.GetEnergyCentre().AddSchedule(TPD.tpdScheduleType.SCHT_MULTISTORE)
                zoneSchedule = plantRoom.GetEnergyCentre().AddSchedule(TPD.tpdScheduleType.SCHT_MULTISTORE)
                occupancySchedule.Name = rm.GetString("LBL_OccupancySchedule")
                systemSchedule.Name = rm.GetString("LBL_SystemSchedule")
                zoneSchedule.Name = rm.GetString("LBL_ZoneSchedule")
                occupancySchedule.FunctionType = TPD.tpdScheduleFunctionType.SCHF_PERIOD
                systemSchedule.FunctionType = TPD.tpdScheduleFunctionType.SCHF_PERIOD
                zoneSchedule.FunctionType = TPD.tpdScheduleFunctionType.SCHF_DAILY
                occupancySchedule.FunctionLoads = 1024
                systemSchedule.FunctionLoads = 1036
                zoneSchedule.FunctionLoads = 1036

                '######################System Code#############################
                For i As Integer = 1 To plantRoom.GetSystemCount
                    ' Every system in the plant room gets the shared system schedule, including
                    ' systems that were there before this run.
                    plantRoom.GetSystem(i).SetSystemSchedule(systemSchedule)
                Next

                ' Only null entries are skipped here; ExcludeFromExport is not consulted in this
                ' branch. Types not listed in the Select get no occupancy schedule.
                For Each s As HVACSystem In modelfield.Systems
                    If s Is Nothing Then Continue For
                    ' Depending on the type, the occupancy schedule goes to the members, to the
                    ' system itself, or to both.
                    Select Case s.Type
                    'CAV Roof Top
                    Case SystemType.sysCAVRooftop
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysChilledCeilingChilledBeam
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysDisplacementVent
                        ' The displacement-vent fan schedule is created on first use and shared by
                        ' every displacement-vent system.
                        If setPointSchedule Is Nothing Then
                            setPointSchedule = plantRoom.GetEnergyCentre().AddSchedule(TPD.tpdScheduleType.SCHT_MULTISTORE)
                            setPointSchedule.Name = rm.GetString("LBL_DisplacementVentFanSchedule")
                            setPointSchedule.FunctionType = TPD.tpdScheduleFunctionType.SCHF_PERIOD
                            setPointSchedule.FunctionLoads = 1028
                        End If
                        For Each member As sysDisplacementVentMember In s.Members
                            member.ApplyOccupancySchedule(setPointSchedule)
                        Next
                    Case SystemType.sysFancoil
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysMechVent
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysMixedMode
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysVRF
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysVRFMechVent
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysFancoilHeatingOnly
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysChilledBeamGrp
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next

                    'CAV Terminal Unit
                    Case SystemType.sysCAVTerminal
                        s.ApplyOccupancySchedule(occupancySchedule)
                    Case SystemType.sysCAVReheat
                        s.ApplyOccupancySchedule(occupancySchedule)
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysFATVAV
                        s.ApplyOccupancySchedule(occupancySchedule)
                    Case SystemType.sysExtractOnly
                        s.ApplyOccupancySchedule(occupancySchedule)
                    Case SystemType.sysMechVentRecirc
                        s.ApplyOccupancySchedule(occupancySchedule)
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysNatVent
                        s.ApplyOccupancySchedule(occupancySchedule)
                    Case SystemType.sysVAV
                        s.ApplyOccupancySchedule(occupancySchedule)
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysPFPVAV
                        s.ApplyOccupancySchedule(occupancySchedule)
                    Case SystemType.sysVRFGrpMechVent
                        s.ApplyOccupancySchedule(occupancySchedule)
                    ' Fancoil groups are the one case that mixes schedules: the system gets the
                    ' period occupancy schedule and its members the daily zone schedule.
                    Case SystemType.sysFancoilGrp
                        s.ApplyOccupancySchedule(occupancySchedule)
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(zoneSchedule)
                        Next
                    Case SystemType.sysBaseline1
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysBaseline2
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysBaseline3
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysBaseline4
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysBaseline5
                        s.ApplyOccupancySchedule(occupancySchedule)
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysBaseline6
                        s.ApplyOccupancySchedule(occupancySchedule)
                    Case SystemType.sysBaseline7
                        s.ApplyOccupancySchedule(occupancySchedule)
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysBaseline8
                        s.ApplyOccupancySchedule(occupancySchedule)
                    Case SystemType.sysBaseline9
                        s.ApplyOccupancySchedule(occupancySchedule)
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    Case SystemType.sysBaseline10
                        s.ApplyOccupancySchedule(occupancySchedule)
                        For Each member As HVACSystemMember In s.Members
                            member.ApplyOccupancySchedule(occupancySchedule)
                        Next
                    End Select
                Next
            End If

            ReportProgress(MSG_WATER, 0)
            stepID = rm.GetString("LBL_SettingUpWatersideCircuits")
            ' Circuits have their own sizes, so the cursor steps by each width, and a wrap moves Y
            ' to the lowest bottom edge of the row. Example: at (1800,440), a 300 by 200 circuit
            ' raises maxY to 640 if it was lower and moves X to 2100, which wraps to (100,640).
            For Each c As BaseCircuit In modelfield.Plantroom.Circuits
                c.Export(plantRoom, pt)
                If pt.Y + c.Size.Y > maxY Then maxY = pt.Y + c.Size.Y
                pt.X += c.Size.X
                If pt.X > 1900 Then
                    pt.X = 100
                    pt.Y = maxY
                End If
            Next


            'Surfaces
            If _genThread.CancellationPending Or isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            stepID = rm.GetString("LBL_SettingUpSurfaces")
            ' Surfaces are exported against the document rather than the plant room and use no
            ' cursor.
            For Each s As Surface In modelfield.Surfaces
                s.Export(tpdDoc)
            Next

            If _genThread.CancellationPending Or isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If

            'Save
            stepID = rm.GetString("LBL_Saving")
            ReportProgress(MSG_SAVING, 0)
            ' Only a file created by PerformCreateTask is saved here. With ExistingFile set, the
            ' changes stay in the open document.
            If Not ExistingFile Then
                tpdDoc.Save()
            End If
            ' Outside the Systems client the document object is released now; in the Systems
            ' client it belongs to the host and is only dropped.
            If LaunchClient <> LaunchClientType.Systems Then
                EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
            End If
            tpdDoc = Nothing

            ' An abort that arrives during saving still reports -1, even though the file was
            ' written.
            If _genThread.CancellationPending Or isCancelled Then
                ReportProgress(MSG_COMPLETE, -1)
                Return
            End If
            ReportProgress(MSG_COMPLETE, 0)
        Catch ex As Exception
            ' Any exception in a stage ends up here. The user sees the stage name and the error,
            ' the document is released as on an abort, and isCancelled is set so that the check
            ' below posts -1.
            MsgBox(String.Format(rm.GetString("FMT_FailedAtStepMsgErrorMsg"), stepID, ex.Message))
            If LaunchClient <> LaunchClientType.Systems AndAlso tpdDoc IsNot Nothing Then EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc)
            tpdDoc = Nothing
            isCancelled = True

        End Try
        ' After a caught error, or when an abort was requested, MSG_COMPLETE is posted here with -1.
        If _genThread.CancellationPending Or isCancelled Then
            ReportProgress(MSG_COMPLETE, -1)
            Return
        End If

    End Sub

    ''' <summary>
    ''' Posts one progress message to the target window: message number 1337, with the stage code as
    ''' wparam and a detail value as lparam. With no target the call does nothing, not even the
    ''' console line.
    ''' </summary>
    Private Sub ReportProgress(ByVal wparam As Integer, ByVal lparam As Integer)
        If _messageTarget = 0 Then Return
        Console.WriteLine("Performing taskid: " & wparam.ToString)
        PostMessage(_messageTarget, 1337, wparam, lparam)
    End Sub

#End Region

End Class
