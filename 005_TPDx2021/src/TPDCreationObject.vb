' Builds a TPD document from the Model in three background phases, each on its own
' BackgroundWorker: getting a document and creating its file, importing TSD files, then exporting
' plant room content, systems, schedules, circuits and surfaces before saving. Control moves from
' phase to phase through CreateTaskComplete and TSDImport. TSDImport starts at most one import
' worker per call and starts generation once the index has passed the TSD count. The workers share
' tpdDoc and isCancelled: AbortTask sets the flag, and each phase checks it between steps.
' Progress goes to the host window as message 1337, with a MSG_ constant as wParam.
Imports System.Threading
Imports System.ComponentModel
Imports System.Globalization
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports TPDx2021.tpdxEnums
Imports TPDx2021.tpdxEnums.SystemType
Imports EDSL.Controls

''' <summary>
''' This object is responsible for the phased construction of a TPD File.
''' The parent should wait for the MSG_COMPLETE message to confirm all work is complete
''' </summary>
''' <remarks></remarks>
<System.Runtime.InteropServices.ComVisibleAttribute(False)> Public Class TPDCreationObject

    'Public Message IDs for the create object to send with a reference to the "current" job
    Public Const MSG_STARTING = 1000
    Public Const MSG_FILECREATED = 1001
    Public Const MSG_IMPORTINGTSD = 1002
    Public Const MSG_SCHEDULING = 1003
    Public Const MSG_SETUPSYSTEM = 1004
    Public Const MSG_SAVING = 1005
    ''' <summary>
    ''' Sent with lParam -1 when work stopped through a cancel or a failure, and with 0 only after a
    ''' successful save and release of the document.
    ''' </summary>
    Public Const MSG_COMPLETE = 1006

    ''' <summary>
    ''' Section messages sent from PerformGenTask. They are not sent in numeric order: MSG_FUELGRP
    ''' (1016) is sent after MSG_ELEC and before MSG_RENEW.
    ''' </summary>
    Public Const MSG_DC = 1007
    Public Const MSG_FUEL = 1008
    Public Const MSG_ELEC = 1009
    Public Const MSG_RENEW = 1010
    Public Const MSG_HEAT = 1011
    Public Const MSG_DHW = 1012
    Public Const MSG_COOL = 1013
    Public Const MSG_AIR = 1014
    Public Const MSG_WATER = 1015
    Public Const MSG_FUELGRP = 1016

    ''' <summary>
    ''' Window handle held as an Integer. When it is 0, ReportProgress posts nothing, so a creator
    ''' built with the one-argument constructor gets no notifications.
    ''' </summary>
    Dim _messageTarget As Integer

    Private WithEvents _createThread As BackgroundWorker
    Private WithEvents _tsdThread As BackgroundWorker
    Private WithEvents _genThread As BackgroundWorker

    Private modelfield As Model
    ''' <summary>
    ''' Index of the next TSD to start importing. CreateTaskComplete resets it to 0, and TSDImport
    ''' increments it after each worker start.
    ''' </summary>
    Private tsdImportIndex As Integer
    ''' <summary>
    ''' Set by AbortTask and by failures in the create and generate phases, and read by every phase.
    ''' The create worker cannot be cancelled through CancelAsync, so this flag is its only stop
    ''' signal.
    ''' </summary>
    Private isCancelled As Boolean = False
    ''' <summary>
    ''' Either the host's activeDoc (Systems client) or a document created here. Only the second
    ''' kind is passed to ClearCOMObject; both are set to Nothing when a phase ends.
    ''' </summary>
    Private tpdDoc As TPD.TPDDoc

#Region "Initialise object to perform task or set up thread id for notifications"

    Public ReadOnly Property TheModel As Model
        Get
            Return modelfield
        End Get
    End Property

    ''' <summary>
    ''' Leaves _messageTarget at 0, which silences every ReportProgress call.
    ''' </summary>
    Public Sub New(ByVal _model As Model)
        modelfield = _model
    End Sub

    ''' <summary>
    ''' _target is the handle of the window that receives the posted progress messages and is also
    ''' passed to AddTSDData.
    ''' </summary>
    Public Sub New(ByVal _target As Integer, ByVal _model As Model)
        _messageTarget = _target
        modelfield = _model
    End Sub

    ''' <summary>
    ''' Starts phase 1. The worker is created with cancellation unsupported, which is why AbortTask
    ''' only calls CancelAsync on the TSD and generation workers.
    ''' </summary>
    Public Sub PerformTask()
        _createThread = New BackgroundWorker
        _createThread.WorkerReportsProgress = True
        _createThread.WorkerSupportsCancellation = False
        _createThread.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Cancellation is cooperative. The flag is set at once, but a running export or import step
    ''' runs to its end before the next check reads it.
    ''' </summary>
    Public Sub AbortTask()
        isCancelled = True
        If _tsdThread IsNot Nothing Then
            _tsdThread.CancelAsync()
        End If

        If _genThread IsNot Nothing Then
            _genThread.CancelAsync()
        End If
    End Sub

    ''' <summary>Hands the message to a message window of the controls library, else queues it to the window's own
    ''' target on its thread (no user32 here).</summary>
    Private Shared Function PostMessage(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        ' A message window of the controls library takes priority. When it accepts the message, 1
        ' is returned and no queuing happens here.
        If EDSL.Controls.WinMessageInterceptor.Send(New IntPtr(hwnd), wMsg, New IntPtr(wParam), New IntPtr(lParam)) Then Return 1
        ' FromHandle only finds controls of this process. For any other handle, 0 is returned and
        ' the message is dropped.
        Dim target As Control = Control.FromHandle(New IntPtr(hwnd))
        If target Is Nothing Then Return 0
        ' BeginInvoke queues the call onto the control's own thread and returns at once, so the
        ' calling worker never waits for the window to handle the message.
        target.BeginInvoke(Sub()
                               Dim m = Message.Create(target.Handle, wMsg, New IntPtr(wParam), New IntPtr(lParam))
                               target.WindowTarget.OnMessage(m)
                           End Sub)
        Return 1
    End Function

#End Region

#Region "OPERATION Step 1 - Create the TPD File"

    ''' <summary>
    ''' Phase 1: obtains tpdDoc and, for a new file, creates it at the model's path.
    ''' CreateTaskComplete decides from isCancelled whether phase 2 follows.
    ''' </summary>
    Private Sub PerformCreateTask(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _createThread.DoWork
        ' Worker threads do not inherit the UI culture, so it is set here so that RM strings in
        ' message boxes match OurLanguage.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())

        Try
            If _createThread.CancellationPending Then
                Return
            End If

            ' tell the form we have started
            ReportProgress(MSG_STARTING, 0)

            ' In the Systems client the host's document is reused. It is only released after saving
            ' when it was created here.
            If LaunchClient = LaunchClientType.Systems Then
                tpdDoc = activeDoc
            Else
                tpdDoc = Nothing
                ' The constructor call goes through the library's retry helper with the arguments
                ' 5 and 100, so a failing creation can be tried again before an exception reaches
                ' the Catch.
                EDSL.Controls.Retry.RetryAction(New Action(Sub()
                                                               tpdDoc = New TPD.TPDDoc
                                                           End Sub), 5, 100)
            End If


            If _createThread.CancellationPending OrElse isCancelled Then
                Return
            End If

            ' With ExistingFile set, no file is created here, and PerformGenTask likewise skips
            ' the save.
            If Not ExistingFile Then
                tpdDoc.Create(modelfield.TPDFilePath)
            End If

            If _createThread.CancellationPending OrElse isCancelled Then
                Return
            End If

            If isCancelled Then Exit Sub

        Catch ex As Exception
            ' The exception is swallowed, so the completed handler still runs with e.Cancelled
            ' False. isCancelled makes it stop instead of going on to the TSD import.
            isCancelled = True
            ' The message box is shown from the worker thread, and the worker finishes only after
            ' the user dismisses it.
            MsgBox(RM.GetString("LBL_FailedCreatingTPDFile"))

        End Try
    End Sub


    ''' <summary>
    ''' Runs after PerformCreateTask returns. This is the only place that starts phase 2.
    ''' </summary>
    Private Sub CreateTaskComplete(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _createThread.RunWorkerCompleted
        If e.Cancelled OrElse isCancelled Then
            ReportProgress(MSG_COMPLETE, -1)
        Else
            ReportProgress(MSG_FILECREATED, 0)
            ' The index is reset before the first call so the sequence begins at TSDs(0). With an
            ' empty TSDs list, TSDImport goes straight to starting generation.
            tsdImportIndex = 0
            TSDImport()
        End If
    End Sub

#End Region

#Region "OPERATION Step 2 - Import My TSD Files"
    ''' <summary>
    ''' Each call starts either the import of TSDs(tsdImportIndex) or, once every TSD has been
    ''' started, the generation worker. Moving to the next TSD needs a further call.
    ''' </summary>
    Public Sub TSDImport()
        'If I had a config to worry about I would set it now when tsdImportIndex = 0

        If tsdImportIndex < modelfield.TSDs.Count Then
            ' AndAlso binds tighter than OrElse, so this reads as (worker exists AndAlso cancel
            ' pending) OrElse isCancelled. A set flag stops the sequence even before any import
            ' worker exists.
            If _tsdThread IsNot Nothing AndAlso _tsdThread.CancellationPending OrElse isCancelled Then
                ReportProgress(MSG_COMPLETE, -1)
            Else
                _tsdThread = New BackgroundWorker
                _tsdThread.WorkerReportsProgress = True
                _tsdThread.WorkerSupportsCancellation = True
                ' The TSD entry is handed to the worker as e.Argument, and the index moves on only
                ' after the worker has been started.
                _tsdThread.RunWorkerAsync(modelfield.TSDs(tsdImportIndex))
                tsdImportIndex += 1
            End If
        Else
            ' Reached once tsdImportIndex equals the TSD count, for example on the first call when
            ' TSDs is empty, or on the third call with two TSDs.
            _genThread = New BackgroundWorker
            _genThread.WorkerReportsProgress = True
            _genThread.WorkerSupportsCancellation = True
            _genThread.RunWorkerAsync()
        End If

    End Sub

    ''' <summary>
    ''' Phase 2 worker for one TSD. Its exceptions are caught and shown but do not set isCancelled,
    ''' so later phases are not stopped by a failed import.
    ''' </summary>
    Private Sub PerformTSDImportTask(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _tsdThread.DoWork
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())

        Try
            '// Test I can write to the file.
            Dim cCount = 0
            ' Polls once a second while the file is held open elsewhere. After 10 polls (about 10
            ' seconds) the user is asked whether to keep waiting.
            Do While FileAccess.IsFileOpen(e.Argument)
                System.Threading.Thread.Sleep(1000)
                cCount += 1
                If cCount = 10 Then
                    If MsgBox(RM.GetString("STR_UnableToOpenTSDKeepWaiting"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' Yes restarts the count, giving another 10 seconds before the next
                        ' prompt.
                        cCount = 0
                    Else
                        ' Thrown to leave the wait loop. The Catch below turns it into a message
                        ' box, and the import is skipped.
                        Throw New System.Exception(RM.GetString("LBL_TSDInUseUserCancelledImport"))
                    End If
                End If
            Loop

            ReportProgress(MSG_IMPORTINGTSD, 0)
            ' The message target is passed through so the import can report to the same window
            ' this object posts to.
            tpdDoc.EnergyCentre.AddTSDData(e.Argument, _messageTarget)

        Catch ex As Exception
            MsgBox(FmtStr("FMT_FailedImportingTSDMessage", ex.Message))

        End Try

    End Sub

#End Region

#Region "OPERATION Step 3 - Generate Synthetic Runs"

    ''' <summary>
    ''' Phase 3: writes the model into tpdDoc section by section, checks for cancellation between
    ''' sections, saves, and releases the document. The host learns the outcome only through
    ''' MSG_COMPLETE.
    ''' </summary>
    Private Sub PerformGenTask(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _genThread.DoWork
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())
        ' Updated before each section so the Catch can name the step that failed in its message
        ' box.
        Dim currentTask As String = ""

        Try
            currentTask = RM.GetString("LBL_PreparingObjects")

            Dim pRoom As TPD.PlantRoom
            ' Shared layout cursor for placed icons. It carries on across sections, so each
            ' section continues where the previous one stopped rather than starting a new row.
            Dim startpt As New Point(100, 100)
            Dim row_hgt As Integer = 270

            ReportProgress(MSG_DC, 0)
            ' Each cancel check releases the document, or only detaches it in the Systems client,
            ' and reports MSG_COMPLETE with -1. A step that has started runs to its end before
            ' the next check.
            If _genThread.CancellationPending OrElse isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            End If

            currentTask = RM.GetString("LBL_SettingUpDesignConditions")
            ' Design conditions and fuel sources go into the energy centre before any plant room
            ' component. The electrical grid search further down reads fuel sources back from the
            ' document.
            For Each dc In modelfield.Plantroom.DesignConditions
                dc.Export(tpdDoc.EnergyCentre)
            Next

            ' A plant room that already exists is reused as the target for every later export
            ' instead of adding a new one.
            If ExistingPlantroom IsNot Nothing Then
                pRoom = ExistingPlantroom
            Else
                pRoom = tpdDoc.EnergyCentre.AddPlantRoom
            End If

            ReportProgress(MSG_FUEL, 0)
            If _genThread.CancellationPending OrElse isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            End If

            currentTask = RM.GetString("LBL_SettingUpFuelSources")
            For Each fs In modelfield.Plantroom.FuelSources
                fs.Export(tpdDoc.EnergyCentre)
            Next

            ReportProgress(MSG_ELEC, 0)
            currentTask = RM.GetString("LBL_SettingUpElectricalCircuits")
            For Each eg In modelfield.Plantroom.ElectricGroups

                ' Each group is exported into the plant room and its returned component is placed
                ' at the cursor.
                eg.Export(pRoom).SetPosition(startpt.X, startpt.Y)
                ' The cursor moves 100 to the right and wraps after passing 1900. From X=100, the
                ' 19th icon sits at 1900, X becomes 2000, and the cursor resets to X=100 with Y
                ' 170 lower, from 100 to 270.
                startpt.X += 100
                If startpt.X > 1900 Then
                    startpt.X = 100
                    startpt.Y += 170
                End If
            Next

            If _genThread.CancellationPending OrElse isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            End If

            ReportProgress(MSG_FUELGRP, 0)
            currentTask = RM.GetString("LBL_SettingUpFuelGroups")
            For Each fs In modelfield.Plantroom.FuelGroups

                fs.Export(pRoom).SetPosition(startpt.X, startpt.Y)
                startpt.X += 100
                If startpt.X > 1900 Then
                    startpt.X = 100
                    startpt.Y += 170
                End If

            Next

            If _genThread.CancellationPending OrElse isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            End If

            ReportProgress(MSG_RENEW, 0)
            currentTask = RM.GetString("LBL_SettingUpRenewables")
            For Each ren In modelfield.Plantroom.Renewables
                ' A renewable places itself using startpt. The cursor moves only when the export
                ' returns an object, so skipped items leave no gap.
                Dim ttrx = ren.Export(pRoom, startpt)
                If ttrx IsNot Nothing Then
                    startpt.X += 100
                    If startpt.X > 1900 Then
                        startpt.X = 100
                        startpt.Y += 170
                    End If
                End If

            Next

            If _genThread.CancellationPending OrElse isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            End If

            ReportProgress(MSG_HEAT, 0)
            currentTask = RM.GetString("LBL_SettingUpHeatingCircuits")
            ' Heating, refrigerant, DHW and cooling groups are exported without using the layout
            ' cursor.
            For Each hg In modelfield.Plantroom.HeatGroups
                hg.Export(pRoom)
            Next

            If _genThread.CancellationPending OrElse isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            End If

            currentTask = RM.GetString("LBL_SettingUpRefrigerantCircuits")
            For Each hg In modelfield.Plantroom.RefrigerantGroups
                hg.Export(pRoom)
            Next

            If _genThread.CancellationPending OrElse isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            End If

            ReportProgress(MSG_DHW, 0)
            currentTask = RM.GetString("LBL_SettingUpDHWCircuits")
            For Each hg In modelfield.Plantroom.DHWGroups
                hg.Export(pRoom)
            Next

            If _genThread.CancellationPending OrElse isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            End If

            ReportProgress(MSG_COOL, 0)
            currentTask = RM.GetString("LBL_SettingUpCoolingCircuits")
            For Each hg In modelfield.Plantroom.CoolGroups
                hg.Export(pRoom)
            Next

            If _genThread.CancellationPending OrElse isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            End If

            ReportProgress(MSG_AIR, 0)
            currentTask = RM.GetString("LBL_SettingUpAirsideSystems")
            ' Zone-group GUIDs whose plant room systems are removed after the scan. Removal waits
            ' so that the 1-based GetSystem index loop is not run against a shrinking system list.
            Dim DeleteSystems As New Collection(Of String)
            For Each theZone In modelfield.Zones

                'Get a list of the systems that the user has specified for the foam system which need to be removed
                'Zones inc. foam systems
                If theZone.ZoneGroups.Count = 1 AndAlso theZone.ZoneGroups.First.IsSystem Then
                    If theZone.System IsNot Nothing Then
                        If theZone.System.Type <> sysUnassigned Then
                            For i As Integer = 1 To pRoom.GetSystemCount
                                Dim sys = pRoom.GetSystem(i)
                                If sys.GUID = theZone.ZoneGroups.First.GUID Then
                                    ' Contains keeps each GUID once even when several zones point
                                    ' at the same system, so RemoveSystem is not called twice for
                                    ' one GUID.
                                    If Not DeleteSystems.Contains(sys.GUID) Then DeleteSystems.Add(sys.GUID)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            'Delete the systems (used for removing the foam systems from the crc file)
            For Each itm As String In DeleteSystems
                pRoom.RemoveSystem(itm)
            Next

            ' lParam carries the zero-based system index, so the host can follow progress through
            ' modelfield.Systems. Null entries and systems flagged ExcludeFromExport still send a
            ' message but are not exported.
            For i = 0 To modelfield.Systems.Count - 1
                ReportProgress(MSG_SETUPSYSTEM, i)
                If modelfield.Systems(i) IsNot Nothing AndAlso Not modelfield.Systems(i).ExcludeFromExport Then
                    modelfield.Systems(i).Export(pRoom)
                End If
            Next

            If _genThread.CancellationPending OrElse isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            End If

            ' Outside the LCUKBR case, every zone with a TPDObject is tied to one lighting group
            ' and one equipment group, found or created by their localised names.
            If Not LCUKBR() Then
                'we will set the lighting and equipment tpd electrical groups to a 
                'tpdElectricalGroupCostType = tpdElecGrpTypeCost. We will follow this 
                'with a call to SetElectricalGroup1/2 to track which zones were associted
                'with those electical groups (we need to make sure we have the right electrical 
                'group names)... The different objects support SetElectricalGroup1/2, or AssignedToElecGrp1/2 
                'so we will need to check what version we have to use the compatible call!
                Dim lightingEg As TPD.ElectricalGroup = Nothing
                Dim equipmentEG As TPD.ElectricalGroup = Nothing

                ' The first component with each localised name wins, and later groups with the
                ' same name are ignored.
                For idx = 1 To pRoom.GetComponentCount
                    If TypeOf pRoom.GetComponent(idx) Is TPD.ElectricalGroup Then
                        Dim theEG As TPD.ElectricalGroup = pRoom.GetComponent(idx)
                        If theEG.Name = RM.GetString("LBL_ElectricalGroupLighting") Then
                            If lightingEg Is Nothing Then lightingEg = theEG
                        End If

                        If theEG.Name = RM.GetString("LBL_ElectricalGroupEquipment") Then
                            If equipmentEG Is Nothing Then equipmentEG = theEG
                        End If
                    End If
                Next

                If lightingEg Is Nothing Then
                    lightingEg = pRoom.AddElectricalGroup
                    lightingEg.Name = RM.GetString("LBL_ElectricalGroupLighting")
                    lightingEg.ElectricalGroupType = TPD.tpdElectricalGroupType.tpdElectricalGroupLighting
                    'The components (eg in this case), no longer inherit the icon positions from the old engine. We may have to 
                    'set the icon positions of the components once they have been created on the plantroom. ZoneGroups etc, maybe OK but will have to test. 
                    lightingEg.SetPosition(startpt.X, startpt.Y)
                End If
                ' The cursor advances even when an existing group was reused, so a reused group
                ' still takes up one slot of the layout.
                startpt.X += 100

                If equipmentEG Is Nothing Then
                    equipmentEG = pRoom.AddElectricalGroup
                    equipmentEG.Name = RM.GetString("LBL_ElectricalGroupEquipment")
                    equipmentEG.ElectricalGroupType = TPD.tpdElectricalGroupType.tpdElectricalGroupOther
                    equipmentEG.SetPosition(startpt.X, startpt.Y)
                End If
                startpt.X += 100

                ' Searches for the first electrical fuel source with a positive peak price. A
                ' source whose price stays at 0 is dropped by the reset at the end of the loop
                ' body. If no source qualifies, theGrid ends as Nothing and nothing is assigned.
                Dim theGrid As TPD.FuelSource = Nothing
                For i = 1 To tpdDoc.EnergyCentre.GetFuelSourceCount
                    theGrid = tpdDoc.EnergyCentre.GetFuelSource(i)
                    ' COM booleans report True as -1, so this tests the Electrical flag.
                    If theGrid.Electrical = -1 Then
                        Dim totalCost As Single = 0
                        Select Case theGrid.TimeOfUseType
                            Case TPD.tpdTimeOfUseType.tpdFuelTimeOfUseHourly
                                ' Takes the highest of the 24 hourly prices. For example, prices
                                ' of 0.10 by day and 0.05 by night give 0.10.
                                For hr = 1 To 24
                                    totalCost = Math.Max(totalCost, theGrid.GetHourlyValue(hr))
                                Next

                            ' No price is read here, so for a monthly tariff only OffPeakCost,
                            ' taken after the Select, can make the total positive.
                            Case TPD.tpdTimeOfUseType.tpdFuelTimeOfUseMonthly
                                'Two rates per config point

                            Case TPD.tpdTimeOfUseType.tpdFuelTimeOfUseSeasonal
                                totalCost = Math.Max(totalCost, theGrid.PeakCost)

                            Case TPD.tpdTimeOfUseType.tpdFuelTimeOfUseYearly
                                ' Scans the 8760 hourly values of a 365-day year for the highest
                                ' price.
                                For hr = 1 To 8760
                                    totalCost = Math.Max(totalCost, theGrid.GetYearlyValue(hr))
                                Next
                        End Select
                        totalCost = Math.Max(totalCost, theGrid.OffPeakCost)
                        If totalCost > 0 Then
                            Exit For
                        End If
                    End If
                    theGrid = Nothing
                Next

                'assign the grid to the two electrical groups if they don't have one, preferably with a tariff
                If theGrid IsNot Nothing Then
                    ' Slot 1 is only filled when empty, so a fuel source already set on a reused
                    ' group is kept.
                    If lightingEg.GetFuelSource(1) Is Nothing Then lightingEg.SetFuelSource(1, theGrid)
                    If equipmentEG.GetFuelSource(1) Is Nothing Then equipmentEG.SetFuelSource(1, theGrid)
                    theGrid = Nothing
                End If

                For Each theZone In modelfield.Zones
                    If theZone.TPDObject IsNot Nothing Then
                        ' Zones get the equipment group in slot 1 and the lighting group in slot
                        ' 2. Swapping the order would swap their meanings.
                        theZone.TPDObject.SetElectricalGroup1(equipmentEG)
                        theZone.TPDObject.SetElectricalGroup2(lightingEg)
                    End If
                Next
                lightingEg = Nothing
                equipmentEG = Nothing
            End If

            Dim OccupancySchedule As TPD.PlantSchedule = Nothing
            Dim SystemSchedule As TPD.PlantSchedule = Nothing
            Dim DV_Fan_Schedule As TPD.PlantSchedule = Nothing
            Dim DV_Heating_Schedule As TPD.PlantSchedule = Nothing
            Dim DV_Cooling_Schedule As TPD.PlantSchedule = Nothing
            Dim ZoneSchedule As TPD.PlantSchedule = Nothing

            If LCUKBR() Then
                ' Must run before the lookups below, which find per-system schedules by their
                ' generated names.
                pRoom.GenerateSystemSchedules()

                ZoneSchedule = pRoom.GetEnergyCentre.AddSchedule(TPD.tpdScheduleType.tpdAHUSchedule)
                ZoneSchedule.Name = RM.GetString("LBL_ZoneSchedule")
                ZoneSchedule.FunctionType = TPD.tpdScheduleFunctionType.tpdScheduleController
                ZoneSchedule.FunctionLoads = TPD.tpdScheduleFunctionFlags.tpdScheduleFunctionOccupancy Or TPD.tpdScheduleFunctionFlags.tpdScheduleFunctionSystem Or TPD.tpdScheduleFunctionFlags.tpdScheduleFunctionZones


                For Each hvacSys In modelfield.Systems
                    If hvacSys IsNot Nothing AndAlso Not hvacSys.ExcludeFromExport Then

                        Select Case hvacSys.Type
                            Case SystemType.sysCAVRooftop, SystemType.sysChilledCeilingChilledBeam, SystemType.sysDisplacementVent, SystemType.sysFancoil, SystemType.sysMechVent, SystemType.sysMixedMode, SystemType.sysVRF, SystemType.sysVRFMechVent, SystemType.sysFancoilHeatingOnly

                                For Each member In hvacSys.Members
                                    ' Names are built as TypeStr, member zone name and suffix
                                    ' joined by " - ". For example, TypeStr "Fancoil" and zone
                                    ' "Office" give "Fancoil - Office - Occupancy Schedule". Any
                                    ' change to the naming here must match the generated names.
                                    OccupancySchedule = tpdDoc.EnergyCentre.GetSchedule(member.TypeStr & " - " & member.Zone.Name & " - Occupancy Schedule")
                                    ' tasAssert only checks that the lookup found a schedule. The
                                    ' lines that follow go on to use whatever the lookup returned.
                                    tasAssert(OccupancySchedule IsNot Nothing)
                                    member.ApplyOccupancySchedule(OccupancySchedule)

                                    SystemSchedule = tpdDoc.EnergyCentre.GetSchedule(member.TypeStr & " - " & member.Zone.Name & " - System Schedule")
                                    tasAssert(SystemSchedule IsNot Nothing)
                                    member.SetOperableHours(SystemSchedule)
                                Next

                            Case SystemType.sysNatVent, SystemType.sysVRFGrpMechVent, SystemType.sysExtractOnly
                                OccupancySchedule = tpdDoc.EnergyCentre.GetSchedule(hvacSys.TypeStr & " - " & hvacSys.Name & " - Occupancy Schedule")
                                tasAssert(OccupancySchedule IsNot Nothing)
                                hvacSys.ApplyOccupancySchedule(OccupancySchedule)

                                SystemSchedule = tpdDoc.EnergyCentre.GetSchedule(hvacSys.TypeStr & " - " & hvacSys.Name & " - System Schedule")
                                tasAssert(SystemSchedule IsNot Nothing)
                                hvacSys.SetOperableHours(SystemSchedule)

                            Case SystemType.sysFATVAV, SystemType.sysVAV, SystemType.sysCAVTerminal
                                '// Terminal systems apply the occupancy and operable hours from within the parent system. The zone schedule will 
                                '// handle control of the terminals and so the terminals will not have custom schedules applied.

                                'apply the zone schedule to the parent after applying the occupancy profile (which exists in the TSD already)
                                OccupancySchedule = tpdDoc.EnergyCentre.GetSchedule(hvacSys.TypeStr & " - " & hvacSys.Name & " - Occupancy Schedule")
                                tasAssert(OccupancySchedule IsNot Nothing)
                                hvacSys.ApplyOccupancySchedule(OccupancySchedule)

                                SystemSchedule = tpdDoc.EnergyCentre.GetSchedule(hvacSys.TypeStr & " - " & hvacSys.Name & " - System Schedule")
                                tasAssert(SystemSchedule IsNot Nothing)
                                hvacSys.SetOperableHours(SystemSchedule)

                                ' Terminal members take the shared zone schedule, while the parent
                                ' keeps its own occupancy schedule and operable hours.
                                For Each member In hvacSys.Members
                                    member.ApplyOccupancySchedule(ZoneSchedule)
                                Next

                            Case SystemType.sysCAVReheat, SystemType.sysMechVentRecirc
                                OccupancySchedule = tpdDoc.EnergyCentre.GetSchedule(hvacSys.TypeStr & " - " & hvacSys.Name & " - Occupancy Schedule")
                                tasAssert(OccupancySchedule IsNot Nothing)
                                hvacSys.ApplyOccupancySchedule(OccupancySchedule)

                                SystemSchedule = tpdDoc.EnergyCentre.GetSchedule(hvacSys.TypeStr & " - " & hvacSys.Name & " - System Schedule")
                                tasAssert(SystemSchedule IsNot Nothing)
                                hvacSys.SetOperableHours(SystemSchedule)

                                For Each member In hvacSys.Members
                                    ' These members share their parent's occupancy schedule rather
                                    ' than the zone schedule.
                                    member.ApplyOccupancySchedule(OccupancySchedule)
                                Next

                        End Select

                        ' Displacement vent systems also got per-member schedules from the first
                        ' Select. In addition, their coils get the shared heating and cooling
                        ' schedules set here.
                        If hvacSys.Type = SystemType.sysDisplacementVent Then
                            ' Both coil schedules are created on the first displacement vent
                            ' system and reused by every later one.
                            If DV_Heating_Schedule Is Nothing AndAlso DV_Cooling_Schedule Is Nothing Then
                                DV_Heating_Schedule = pRoom.GetEnergyCentre.AddSchedule(TPD.tpdScheduleType.tpdAHUSchedule)
                                DV_Cooling_Schedule = pRoom.GetEnergyCentre.AddSchedule(TPD.tpdScheduleType.tpdAHUSchedule)
                                DV_Heating_Schedule.Name = RM.GetString("LBL_DisplacementVentHeatingSchedule")
                                DV_Cooling_Schedule.Name = RM.GetString("LBL_DisplacementVentCoolingSchedule")
                                DV_Heating_Schedule.FunctionType = TPD.tpdScheduleFunctionType.tpdScheduleCoil
                                DV_Cooling_Schedule.FunctionType = TPD.tpdScheduleFunctionType.tpdScheduleCoil
                                DV_Heating_Schedule.FunctionLoads = 8
                                DV_Cooling_Schedule.FunctionLoads = 4
                            End If

                            For Each member In hvacSys.Members
                                ' The cast requires that every member of a displacement vent
                                ' system is a sysDisplacementVentMember.
                                With CType(member, sysDisplacementVentMember)
                                    .HeatingCoil.TPDObject.SetSchedule(DV_Heating_Schedule)
                                    .CoolingCoil.TPDObject.SetSchedule(DV_Cooling_Schedule)
                                End With
                            Next
                        End If

                    End If
                Next

            Else
                'The following block sits within an else so that the KBR handling above works

                OccupancySchedule = pRoom.GetEnergyCentre.AddSchedule(TPD.tpdScheduleType.tpdAHUSchedule)
                ' Three schedules are shared by the whole plant room: occupancy, system and zone.
                SystemSchedule = pRoom.GetEnergyCentre.AddSchedule(TPD.tpdScheduleType.tpdAHUSchedule)
                ZoneSchedule = pRoom.GetEnergyCentre.AddSchedule(TPD.tpdScheduleType.tpdAHUSchedule)
                OccupancySchedule.Name = RM.GetString("LBL_OccupancySchedule")
                SystemSchedule.Name = RM.GetString("LBL_SystemSchedule")
                ZoneSchedule.Name = RM.GetString("LBL_ZoneSchedule")
                OccupancySchedule.FunctionType = TPD.tpdScheduleFunctionType.tpdScheduleCoil
                SystemSchedule.FunctionType = TPD.tpdScheduleFunctionType.tpdScheduleCoil
                ZoneSchedule.FunctionType = TPD.tpdScheduleFunctionType.tpdScheduleController
                OccupancySchedule.FunctionLoads = TPD.tpdScheduleFunctionFlags.tpdScheduleFunctionOccupancy
                SystemSchedule.FunctionLoads = TPD.tpdScheduleFunctionFlags.tpdScheduleFunctionOccupancy Or TPD.tpdScheduleFunctionFlags.tpdScheduleFunctionSystem Or TPD.tpdScheduleFunctionFlags.tpdScheduleFunctionZones
                ZoneSchedule.FunctionLoads = TPD.tpdScheduleFunctionFlags.tpdScheduleFunctionOccupancy Or TPD.tpdScheduleFunctionFlags.tpdScheduleFunctionSystem Or TPD.tpdScheduleFunctionFlags.tpdScheduleFunctionZones

                ' Every system in the plant room gets the shared system schedule, including
                ' systems that were already in a reused plant room.
                For i As Integer = 1 To pRoom.GetSystemCount
                    pRoom.GetSystem(i).SetSystemSchedule(SystemSchedule)
                Next

                ' For the purpose of obtaining the zone schedule .GUID reference, systems have used this as the parent GUID. 
                ' This ensures the fractional gains for each zone can be correctly identified.
                ' Some systems have multiple zones (e.g. FATVAV) so the schedule used to describe the system operation needs to reference the zone (so it has the correct fractional gains)
                ' For other systems (e.g. DHP's) the schedule should still reference the parent, but the member can reference the zone. 

                For Each hvacSys In modelfield.Systems
                    ' Null entries are skipped. A type not listed in any Case gets no occupancy
                    ' schedule.
                    If hvacSys Is Nothing Then Continue For
                    Select Case hvacSys.Type
                        Case SystemType.sysCAVRooftop, SystemType.sysChilledCeilingChilledBeam, SystemType.sysFancoil, SystemType.sysMechVent, SystemType.sysMixedMode, SystemType.sysVRF, SystemType.sysVRFMechVent, SystemType.sysFancoilHeatingOnly, SystemType.sysChilledBeamGrp, sysBaseline1, sysBaseline2, sysBaseline3, sysBaseline4, sysBaseline9, sysBaseline10, sysBaseline11, sysBaseline12, sysBaseline13
                            For Each member In hvacSys.Members
                                member.ApplyOccupancySchedule(OccupancySchedule)
                            Next
                        Case SystemType.sysDisplacementVent
                            ' Created once on the first displacement vent system and shared by the
                            ' members of all such systems.
                            If DV_Fan_Schedule Is Nothing Then
                                DV_Fan_Schedule = pRoom.GetEnergyCentre.AddSchedule(TPD.tpdScheduleType.tpdAHUSchedule)
                                DV_Fan_Schedule.Name = RM.GetString("LBL_DisplacementVentFanSchedule")
                                DV_Fan_Schedule.FunctionType = TPD.tpdScheduleFunctionType.tpdScheduleCoil
                                DV_Fan_Schedule.FunctionLoads = TPD.tpdScheduleFunctionFlags.tpdScheduleFunctionOccupancy Or TPD.tpdScheduleFunctionFlags.tpdScheduleFunctionSystem
                            End If
                            For Each member In hvacSys.Members
                                CType(member, sysDisplacementVentMember).ApplyOccupancySchedule(DV_Fan_Schedule)
                            Next
                        Case SystemType.sysNatVent, SystemType.sysExtractOnly
                            hvacSys.ApplyOccupancySchedule(OccupancySchedule)
                        ' For these types, the parent takes the occupancy schedule and each member
                        ' takes the zone schedule.
                        Case SystemType.sysFATVAV, SystemType.sysPFPVAV, SystemType.sysCAVTerminal, SystemType.sysVRFGrpMechVent, sysBaseline6, sysBaseline8
                            hvacSys.ApplyOccupancySchedule(OccupancySchedule)
                            For Each member In hvacSys.Members
                                member.ApplyOccupancySchedule(ZoneSchedule)
                            Next
                        Case SystemType.sysCAVReheat, SystemType.sysMechVentRecirc
                            hvacSys.ApplyOccupancySchedule(OccupancySchedule)
                            For Each member In hvacSys.Members
                                member.ApplyOccupancySchedule(OccupancySchedule)
                            Next
                        Case SystemType.sysVAV, sysBaseline5, sysBaseline7, sysBaseline9Multi, sysBaseline10Multi
                            hvacSys.ApplyOccupancySchedule(OccupancySchedule)
                            For Each member In hvacSys.Members
                                member.ApplyOccupancySchedule(ZoneSchedule)
                            Next
                        Case SystemType.sysFancoilGrp
                            hvacSys.ApplyOccupancySchedule(OccupancySchedule)
                            For Each member In hvacSys.Members
                                member.ApplyOccupancySchedule(ZoneSchedule)
                            Next
                    End Select
                Next
            End If

            ReportProgress(MSG_WATER, 0)
            currentTask = RM.GetString("LBL_SettingUpWatersideCircuits")
            ' Circuits advance the cursor by their own width. row_hgt tracks the lowest bottom
            ' edge seen, so a wrap starts the next row below the tallest circuit. For example, at
            ' Y=270 a circuit 300 high raises row_hgt to 570, and after the wrap Y becomes 570.
            For Each circuit In modelfield.Plantroom.Circuits
                circuit.Export(pRoom, startpt)
                If startpt.Y + circuit.Size.Y > row_hgt Then row_hgt = startpt.Y + circuit.Size.Y
                startpt.X += circuit.Size.X
                If startpt.X > 1900 Then
                    startpt.X = 100
                    startpt.Y = row_hgt
                End If
            Next

            If _genThread.CancellationPending OrElse isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            End If

            currentTask = RM.GetString("LBL_SettingUpSurfaces")
            For Each srf In modelfield.Surfaces
                ' Surfaces are exported against the whole document rather than the plant room.
                srf.Export(tpdDoc)
            Next


            If _genThread.CancellationPending OrElse isCancelled Then
                If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
                tpdDoc = Nothing
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            End If

            currentTask = RM.GetString("LBL_Saving")
            ReportProgress(MSG_SAVING, 0)

            ' Only a file created in phase 1 is saved here, matching the Create call in
            ' PerformCreateTask.
            If Not ExistingFile Then
                tpdDoc.Save()
            End If

            ' activeDoc belongs to the host, so it is only detached in the Systems client, not
            ' released.
            If LaunchClient <> LaunchClientType.Systems Then FileAccess.ClearCOMObject(tpdDoc)
            tpdDoc = Nothing

            ' A cancel that arrives during the save still ends with lParam -1, even though the
            ' document has already been saved and released.
            If _genThread.CancellationPending OrElse isCancelled Then
                ReportProgress(MSG_COMPLETE, -1)
                Exit Sub
            Else
                ReportProgress(MSG_COMPLETE, 0)
            End If

        Catch ex As Exception
            ' The message names the section recorded in currentTask. The document is released
            ' first unless it is the host's or already Nothing.
            MsgBox(FmtStr("FMT_FailedAtStepMsgErrorMsg", currentTask, ex.Message))
            If LaunchClient <> LaunchClientType.Systems AndAlso tpdDoc IsNot Nothing Then FileAccess.ClearCOMObject(tpdDoc)
            tpdDoc = Nothing
            ' Setting the flag makes the check after the Try report MSG_COMPLETE with -1.
            isCancelled = True

        End Try

        ' This sits after the Try so that a failure, or a cancel seen after an exception, still
        ' reports MSG_COMPLETE with -1. The host can therefore receive MSG_COMPLETE more than once when
        ' cancelling.
        If _genThread.CancellationPending Or isCancelled Then
            ReportProgress(MSG_COMPLETE, -1)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Called from all three workers. wparam is the MSG_ constant and lparam its detail, and both
    ''' go out under message id 1337.
    ''' </summary>
    Private Sub ReportProgress(ByVal wparam As Integer, ByVal lparam As Integer)
        ' The Integer converts to Boolean, so any nonzero handle counts as a target and 0 disables
        ' reporting.
        If _messageTarget Then
            System.Console.WriteLine("Performing taskid: " & wparam.ToString)
            PostMessage(_messageTarget, 1337, wparam, lparam)
        End If
    End Sub

End Class
