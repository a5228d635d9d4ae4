' Lets the user pick a TPD file, opens it over COM and finds which TBD building file belongs to
' its TSD results. A BackgroundWorker then gathers every zone of every simulated system, including
' zones nested in component groups, and totals each zone's heating and cooling duties. It also
' picks a fresh-air flow from the zone's hourly duct results, then writes these values into the
' TBD zone with the same GUID and saves. The worker and the completion handler share the document
' fields and the flags criticalFailure, isCancelled and completedSucessfully, which decide the
' final status shown. closeAll releases both COM documents.
Imports System.ComponentModel

Public Class frmMain
    Public tpdDocument As TPD.TPDDoc
    Dim tbdDocument As TBD.TBDDocument

    Dim fpathTPD As String
    ''' <summary>
    ''' Assigned in this class only when exactly one TSD data set exists; with several, this class
    ''' shows frmSelectTSD and does not set the path itself.
    ''' </summary>
    Public fpathTBD As String

    ''' <summary>
    ''' Starts at 1 because it is used as the 1-based probe index in frmMain_Load, and only
    ''' afterwards holds the number of TSD data sets.
    ''' </summary>
    Dim tsdDataCount As Integer = 1

    Private bwTransfer As BackgroundWorker

    ''' <summary>
    ''' Set once the worker has ended in a non-fatal state; the Cancel button then exits the
    ''' application instead of cancelling.
    ''' </summary>
    Dim finishedWorking As Boolean = False

    ''' <summary>
    ''' Written by the worker thread and read by bwTransfer_RunWorkerCompleted to choose which
    ''' outcome to show.
    ''' </summary>
    Public criticalFailure As Boolean = False
    Public isCancelled As Boolean = False
    Public completedSucessfully As Boolean = False


    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim fpathDialog As OpenFileDialog
        fpathDialog = New System.Windows.Forms.OpenFileDialog
        fpathDialog.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path") & IO.Path.DirectorySeparatorChar
        fpathDialog.Filter = "TPD files (*.tpd)|*.tpd"
        fpathDialog.ShowDialog()

        fpathTPD = fpathDialog.FileName

        ' A cancelled dialog leaves FileName empty, so the form is disposed before any COM object
        ' is created.
        If fpathTPD = "" Then
            Me.Dispose()
            Exit Sub
        End If

        tpdDocument = New TPD.TPDDocClass()
        If Not tpdDocument.Open(fpathTPD) Then
            MsgBox("Failed to open the TPD!", MsgBoxStyle.Critical)
            tpdDocument.Close()
            EDSL.Controls.FileAccess.ClearCOMObject(tpdDocument)
            tpdDocument = Nothing

            Me.Dispose()
            Exit Sub

        End If

        ' Probes GetTSDData at 1, 2, ... until it returns Nothing; with two data sets, index 3 is
        ' the first Nothing, so the counter ends at 3 and the decrement gives 2.
        Do While tpdDocument.EnergyCentre.GetTSDData(tsdDataCount) IsNot Nothing
            tsdDataCount += 1
        Loop
        tsdDataCount -= 1

        If tsdDataCount = 0 Then
            MsgBox("No TSD data associated with TPD!", MsgBoxStyle.Critical)
            Call closeAll()
            Me.Dispose()
            Exit Sub
        ElseIf tsdDataCount = 1 Then
            fpathTBD = tpdDocument.EnergyCentre.GetTSDData(1).TBDPath
        Else
            frmSelectTSD.TopMost = True
            frmSelectTSD.ShowDialog()
        End If

        ' Handlers are attached before RunWorkerAsync so that no progress or completion event is
        ' missed.
        bwTransfer = New BackgroundWorker
        bwTransfer.WorkerReportsProgress = True
        bwTransfer.WorkerSupportsCancellation = True

        AddHandler bwTransfer.DoWork, AddressOf Me.bwTransfer_DoWork
        AddHandler bwTransfer.ProgressChanged, AddressOf Me.bwTransfer_Progresschanged
        AddHandler bwTransfer.RunWorkerCompleted, AddressOf Me.bwTransfer_RunWorkerCompleted
        Me.bwTransfer.RunWorkerAsync()

        Me.TopMost = True

    End Sub
    ''' <summary>
    ''' Runs on the worker thread, so label text goes through updateStatus (Invoke) and the progress
    ''' bar through ReportProgress. Any early Exit Sub leaves completedSucessfully False and the TBD
    ''' unsaved.
    ''' </summary>
    Private Sub bwTransfer_DoWork(sender As Object, e As DoWorkEventArgs)

        Dim Sys As TPD.System
        Dim Component As TPD.SystemComponent

        Dim AllZones As New Collection
        Dim comboZones As Collection

        Dim systemZone As TPD.SystemZone
        Dim radiatorComponent As TPD.Radiator
        Dim UAHX As Object

        Dim arrDuctFlowrate As Array

        Dim i As Integer
        Dim j As Integer
        updateStatus("Gathering zones...")
        For i = 1 To tpdDocument.EnergyCentre.GetPlantRoomCount()

            For j = 1 To tpdDocument.EnergyCentre.GetPlantRoom(i).GetSystemCount()
                Sys = tpdDocument.EnergyCentre.GetPlantRoom(i).GetSystem(j)
                ' A zero result is treated as "not simulated"; setting criticalFailure makes the
                ' completion handler dispose the form and close both documents.
                If Sys.GetSimulationData() = 0 Then
                    MsgBox("System: """ & Sys.Name & """ has not been simulated! Please simulate the entire plant room and try again.", MsgBoxStyle.Critical)
                    criticalFailure = True
                    Exit Sub
                End If

                comboZones = GetZonesInSystemRecursive(Sys)

                Dim z As TPD.SystemZone
                For Each z In comboZones
                    AllZones.Add(z)
                Next
            Next j
        Next i

        ' arrVal, arrValCool, maxheat, maxCool and maxFresh are read at zone index i-1, while
        ' zoneGuid is read at i (1 to Count), so its element 0 stays unused.
        Dim arrVal(AllZones.Count - 1) As Single
        Dim arrValCool(AllZones.Count - 1) As Single


        Dim oa As Single
        Dim systemData() As Single
        Dim itemData As TBD.zone = Nothing

        Dim maxheat(AllZones.Count) As Single
        Dim maxCool(AllZones.Count) As Single
        Dim maxFresh(AllZones.Count) As Single

        Dim markerFound As Boolean = False

        Dim zoneGuid(AllZones.Count) As String

        updateStatus("Going through each zone and extracting data")
        For i = 1 To AllZones.Count
            markerFound = False
            systemZone = AllZones.Item(i)
            ' The first zone load's GUID is the only key later used to find the matching TBD zone.
            zoneGuid(i) = systemZone.getzoneload(1).guid

            For j = 1 To systemZone.GetZoneComponentCount()
                Component = systemZone.GetZoneComponent(j)

                If checkForCancel(e) Then
                    Exit Sub
                End If

                ' Radiators add only heating duty. Any other component is read late-bound through
                ' HeatingDuty and CoolingDuty, so a component without those members throws, and
                ' the completion handler then reports the exception message.
                If TypeOf Component Is TPD.Radiator Then
                    radiatorComponent = Component
                    arrVal(i - 1) = radiatorComponent.Duty.value
                    maxheat(i - 1) += arrVal(i - 1)
                Else
                    UAHX = Component
                    arrVal(i - 1) = UAHX.HeatingDuty.value
                    arrValCool(i - 1) = UAHX.CoolingDuty.value
                    maxheat(i - 1) += arrVal(i - 1)
                    maxCool(i - 1) += arrValCool(i - 1)
                End If
            Next j

            ' With no output duct at index 1, the zone's fresh-air flow is 0.
            If Not systemZone.getoutputductcount(1) = 0 Then
                ' Reads 8760 hourly values for the first output duct. If any hour exceeds the
                ' FreshAir value, the zone uses its full FlowRate; for example FreshAir 50 with a
                ' peak hour of 60 selects FlowRate.
                arrDuctFlowrate = systemZone.getoutputduct(1, 1).getresultsdata(CType(0, TPD.tpdResultsPeriod), CType(3, TPD.tpdCombinerType), 1, 1, 8760)
                oa = systemZone.FreshAir.Value
                Dim k As Integer
                For k = 1 To 8760
                    If arrDuctFlowrate(k) > oa Then
                        markerFound = True
                        Exit For
                    End If
                Next k
                If markerFound Then
                    maxFresh(i - 1) = systemZone.FlowRate.Value
                Else
                    maxFresh(i - 1) = systemZone.FreshAir.Value
                End If
            Else
                maxFresh(i - 1) = 0.0F
            End If

            ' The first pass fills 0 to 50 percent; with 4 zones, i = 2 reports 2/8*100 = 25.
            bwTransfer.ReportProgress((i / (AllZones.Count * 2)) * 100)
        Next i

        ' The TBD is opened only after all TPD data has been gathered, so a failure while
        ' gathering never touches it.
        tbdDocument = New TBD.TBDDocumentClass()
        If Not tbdDocument.open(fpathTBD) Then
            Call closeAll()
            updateStatus("Failed to open TBD")
            MsgBox("Failed to open TBD." & vbNewLine & vbNewLine & "Make sure the TSD and TBD are in their correct locations & not in use.", MsgBoxStyle.Critical)
            criticalFailure = True
            Exit Sub
        End If

        updateStatus("Putting data into TBD")
        Dim k2 As Integer
        For k2 = 1 To AllZones.Count

            If checkForCancel(e) Then
                Exit Sub
            End If

            itemData = tbdDocument.Building.FindZoneNoCreate(zoneGuid(k2))

            If itemData Is Nothing Then
                MsgBox("A System.Zone in the TPD file has a ZoneLoad.guid not found in the associated TBD. Cannot continue.", MsgBoxStyle.Critical)
                criticalFailure = True
                Exit Sub
            End If

            ' A coefficient of -4 is treated as a phase change material zone and aborts the run
            ' before anything is saved.
            If itemData.fixedConvectionCoefficient = -4 Then
                MsgBox("Phase Change Material zone found. Cannot continue.", MsgBoxStyle.Critical)
                criticalFailure = True
                Exit Sub
            End If

            If itemData Is Nothing Then
                MsgBox("One or more zones found in the systems file are missing from the TBD. No changes will be made to the source tbd.", MsgBoxStyle.Critical)
                criticalFailure = True
                Exit Sub
            End If

            itemData.maxHeatingLoad = maxheat(k2 - 1)
            itemData.maxCoolingLoad = maxCool(k2 - 1)

            ' Index 1 of the DSC data receives the fresh-air flow divided by 1000, and index 0 is
            ' copied from it; a flow of 250 writes 0.25 to both.
            systemData = itemData.GetDSCData()
            systemData(1) = (maxFresh(k2 - 1) / 1000)
            systemData(0) = systemData(1)
            itemData.SetDSCData(systemData)
            ' The second pass fills 50 to 100 percent; with 4 zones, k2 = 2 reports 50 + 25 = 75.
            bwTransfer.ReportProgress(50 + (k2 / AllZones.Count) / 2 * 100)
        Next k2

        ' Reached only when every zone was found and no cancel was seen, so the TBD is saved
        ' either in full or not at all.
        tbdDocument.save()
        Call closeAll()
        completedSucessfully = True
    End Sub
    ''' <summary>
    ''' Runs on the UI thread after DoWork returns, whether it returned normally, returned early or
    ''' threw.
    ''' </summary>
    Private Sub bwTransfer_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' Success needs completedSucessfully without a critical failure. completedSucessfully stays False on cancel or failure.
        If Not criticalFailure And completedSucessfully Then
            lblStatus.Text = "Finished"
            pbarMain.Value = 100
            btnCancel.Text = "Close"
            finishedWorking = True
        ElseIf isCancelled Then
            lblStatus.Text = "Cancelled. No changes made to TBD"
            Call closeAll()
            pbarMain.Value = 0
            btnCancel.Text = "Close"
            finishedWorking = True
        ElseIf Not completedSucessfully And Not criticalFailure Then
            lblStatus.Text = "Unknown error: No changes saved"
            If e.Error IsNot Nothing Then lblStatus.Text = "Error: " & e.Error.Message & ". No changes saved"
            Call closeAll()
            pbarMain.Value = 0
            finishedWorking = True
            btnCancel.Text = "Close"
        ElseIf criticalFailure Then
            Me.Dispose()
            Call closeAll()
        End If
    End Sub

    ''' <summary>
    ''' Percentages above 100 are clamped to 100 before being assigned to the progress bar value.
    ''' </summary>
    Private Sub bwTransfer_Progresschanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim progressPercentage As Single
        progressPercentage = e.ProgressPercentage
        If progressPercentage > 100 Then
            progressPercentage = 100
        End If
        pbarMain.Value = progressPercentage
    End Sub


    ''' <summary>
    ''' Each document is closed and released only while its field is set, and each field is then set
    ''' to Nothing, so a repeated call does nothing further.
    ''' </summary>
    Public Sub closeAll()
        If tpdDocument IsNot Nothing Then
            tpdDocument.Close()
            EDSL.Controls.FileAccess.ClearCOMObject(tpdDocument)
            tpdDocument = Nothing
        End If

        If tbdDocument IsNot Nothing Then
            tbdDocument.close()
            EDSL.Controls.FileAccess.ClearCOMObject(tbdDocument)
            tbdDocument = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Collects only SystemZone components, either direct or inside component groups, depth-first
    ''' in component index order; other component types are skipped.
    ''' </summary>
    Public Function GetZonesInSystemRecursive(ByVal mySystem As TPD.System) As Collection

        Dim allZones As New Collection
        Dim countcomp As Integer

        For countcomp = 1 To mySystem.GetComponentCount

            Dim comp As TPD.SystemComponent
            comp = mySystem.GetComponent(countcomp)

            If TypeOf comp Is TPD.SystemZone Then
                Dim zoneComp As TPD.SystemZone
                zoneComp = mySystem.GetComponent(countcomp)
                allZones.Add(zoneComp)
            ElseIf TypeOf comp Is TPD.ComponentGroup Then
                Dim groupComp As TPD.ComponentGroup
                groupComp = mySystem.GetComponent(countcomp)
                Dim componentGrpRecursive As Collection
                componentGrpRecursive = GetZonesInGroupRecursive(groupComp)
                For Each i In componentGrpRecursive
                    allZones.Add(i)
                Next
            End If
        Next

        GetZonesInSystemRecursive = allZones
    End Function

    ''' <summary>
    ''' Recurses once per level of group nesting and returns the zones in the same order they appear
    ''' in the groups.
    ''' </summary>
    Public Function GetZonesInGroupRecursive(ByVal myGroup As TPD.ComponentGroup) As Collection

        Dim allZones As New Collection
        Dim countcomp As Integer

        For countcomp = 1 To myGroup.GetComponentCount

            Dim comp As TPD.SystemComponent
            comp = myGroup.GetComponent(countcomp)

            If TypeOf comp Is TPD.SystemZone Then
                Dim zoneComp As TPD.SystemZone
                zoneComp = myGroup.GetComponent(countcomp)
                allZones.Add(zoneComp)
            ElseIf TypeOf comp Is TPD.ComponentGroup Then
                Dim groupComp As TPD.ComponentGroup
                groupComp = myGroup.GetComponent(countcomp)
                Dim componentGrpRecursive As Collection
                componentGrpRecursive = GetZonesInGroupRecursive(groupComp)
                For Each i In componentGrpRecursive
                    allZones.Add(i)
                Next
            End If
        Next

        GetZonesInGroupRecursive = allZones


    End Function
    Public Delegate Sub SetTextCallback(ByVal [text] As String)

    ''' <summary>
    ''' Calls Invoke, which waits for the UI thread, only when called off the UI thread; a call made
    ''' on the UI thread changes nothing.
    ''' </summary>
    Private Sub updateStatus(ByVal str As String)
        If (Me.lblStatus.InvokeRequired) Then
            Dim d As New SetTextCallback(AddressOf SetText)
            Me.Invoke(d, New Object() {(str & "")})
        End If
    End Sub

    Private Sub SetText(ByVal [text] As String)
        Me.lblStatus.Text = [text]
    End Sub

    ''' <summary>
    ''' Returns the largest element from index 1 to the end; index 0 is never compared, and an array
    ''' with fewer than two elements throws on arr(1).
    ''' </summary>
    Function findMax(arr() As Single) As Single
        Dim max As Single = arr(1)

        Dim i As Integer
        For i = 1 To arr.Length - 1
            If arr(i) > max Then
                max = arr(i)
            End If
        Next

        findMax = max

    End Function

    ''' <summary>
    ''' Looks up running processes named TPD and TBD and kills all of them only if the user answers
    ''' Yes; with none found, debugKill stays 0 and nothing is killed.
    ''' </summary>
    Private Sub debugKillAll()
        Dim tpdDebug() As Process
        Dim tbdDebug() As Process

        Dim debugKill As Integer = 0

        tpdDebug = Process.GetProcessesByName("TPD")
        tbdDebug = Process.GetProcessesByName("TBD")

        If tpdDebug.Length > 0 Or tbdDebug.Length > 0 Then
            debugKill = MsgBox("Debug: Open TPD/TBDs have been found. Do you want to terminate these? " & vbNewLine _
                               & vbNewLine & "If you press No, please make sure the files you're about to access are closed.", vbYesNo)
        End If
        If debugKill = vbYes Then
            Dim y As Process
            For Each y In tpdDebug
                y.Kill()
            Next
            Dim x As Process
            For Each x In tbdDebug
                x.Kill()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Before the work ends this sets isCancelled and asks the worker to stop, and the worker
    ''' notices only at its next checkForCancel poll.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        If finishedWorking = True Then
            Application.Exit()
        End If

        isCancelled = True
        bwTransfer.CancelAsync()
    End Sub
    ''' <summary>
    ''' Polled once per zone component while gathering and once per zone while writing. Setting
    ''' e.Cancel marks the run as cancelled, and the function returns False when no cancel is
    ''' pending.
    ''' </summary>
    Private Function checkForCancel(ByRef e As DoWorkEventArgs) As Boolean
        If bwTransfer.CancellationPending Then
            e.Cancel = True
            Return True
        End If
    End Function

End Class
