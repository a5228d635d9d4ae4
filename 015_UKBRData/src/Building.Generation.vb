' Builds the per-run TBD files for a building's actual and reference cases, and hands the notional
' case to NotionalGenerationObj. GenerateActual and GenerateReference follow the same path. Each
' drops any BuildingSet already recorded for the given SourceSet, copies a source TBD into
' Project.CurrentRun.RunDirectory under a suffixed name, and records the copy. It then opens the
' copy through a COM ITBD object, runs a fixed sequence of steps on its Building, saves, and
' releases the object. Between steps each checks the BackgroundWorker for cancellation and reports
' progress, while the part variable records the stage reached so a failure can be reported with
' it. ICBySystemTypeOnly is one of the reference steps; it splits internal conditions so that each
' serves zones of a single system type.
Imports TPDx
Imports TPDx.tpdxEnums
Imports TBD
Imports System.IO
Imports System.ComponentModel
Imports EDSL.Controls
Imports System.Runtime.InteropServices
Imports tas3d
Partial Public Class Building
    Implements IXmlSerialise

    ''' <summary>
    ''' Produces the actual-case TBD for a SourceSet passed as data. Any other object type does no
    ''' work, yet the method still reports completion and returns True. It returns False when a file
    ''' cannot be opened, the COM open fails, an exception occurs or cancellation is pending. A
    ''' Nothing data value throws on GetType and lands in the Catch.
    ''' </summary>
    Public Function GenerateActual(ByVal data As Object, Optional bgw As BackgroundWorker = Nothing) As Boolean
        Dim b As Boolean = True
        Dim sMessage As String = ""
        ' Stage marker: each block sets a 2000-series number before its work, so the Catch can
        ' report where the exception happened through ReportProgress(-10, part).
        Dim part As String = 0
        Dim g As COMObject(Of ITBD) = Nothing
        ' Without a caller's worker a private one is made so the ReportProgress and
        ' CancellationPending calls below always have a target. WorkerReportsProgress must be
        ' True, because ReportProgress throws InvalidOperationException otherwise.
        If bgw Is Nothing Then bgw = New BackgroundWorker With {.WorkerReportsProgress = True}

        Try
            sMessage = "Opening TBD File"
            ' Progress takes three shapes: a small positive step number with a status string, -1
            ' with a Collection, and -10 with the stage marker on failure. The receiving
            ' ProgressChanged handler has to tell these apart.
            If Not bgw Is Nothing Then bgw.ReportProgress(1, sMessage)

            If bgw.CancellationPending = True Then
                Return False
            End If

            part = 2001

            ' The check is for the exact type, so an object of a type derived from SourceSet also
            ' skips all generation.
            If data.GetType Is GetType(SourceSet) Then
                Dim sSourceSet As SourceSet = CType(data, SourceSet)

                ' Walks backwards so that Remove does not shift entries not yet visited. An entry
                ' is removed when its SourceSet is the same object as the one passed in. The inner
                ' loop over Me.SourceSets only decides whether that test runs, so nothing is
                ' removed when SourceSets is empty.
                For i As Integer = Project.CurrentRun.ActualFileSet.BuildingSet.Count - 1 To 0 Step -1
                    Dim bRemove As Boolean = False
                    Dim bSet As BuildingSet = Project.CurrentRun.ActualFileSet.BuildingSet.Item(i)
                    For Each c As SourceSet In Me.SourceSets
                        If bSet.SourceSet Is sSourceSet Then
                            bRemove = True
                            Exit For
                        End If
                    Next

                    If bRemove = True Then
                        Project.CurrentRun.ActualFileSet.BuildingSet.Remove(bSet)
                    End If
                Next

                If Not sSourceSet Is Nothing Then
                    'copy source tbd file to run directory
                    part = 2002
                    Dim actual_Tbd As String
                    Dim actualTbdFileName As String

                    ' An empty PCMSourceTBD path means the plain SourceTBD is copied. Otherwise
                    ' the PCM file must first pass TryOpenFile, and the copy is taken from it.
                    If sSourceSet.PCMSourceTBD.FilePath = "" Then
                        ' Replace is case-insensitive and replaces every ".tbd" occurrence, so a
                        ' path ending "\Office.TBD" becomes "\Office_actual.tbd". Only the last
                        ' path segment is kept below, and it is re-rooted in the run directory.
                        actual_Tbd = Replace(sSourceSet.SourceTBD.FilePath, ".tbd", "_actual.tbd", 1, -1, CompareMethod.Text)
                    Else
                        If EDSL.Controls.FileAccess.TryOpenFile(sSourceSet.PCMSourceTBD.FilePath) = False Then
                            Return False
                        End If

                        actual_Tbd = Replace(sSourceSet.PCMSourceTBD.FilePath, ".tbd", "_actual.tbd", 1, -1, CompareMethod.Text)
                    End If

                    Dim tempArray() As String = actual_Tbd.Split(IO.Path.DirectorySeparatorChar)
                    actualTbdFileName = tempArray(tempArray.Length - 1)
                    actual_Tbd = Project.CurrentRun.RunDirectory & IO.Path.DirectorySeparatorChar & actualTbdFileName

                    part = 2003

                    'copy the tbd file and add to collection
                    If sSourceSet.PCMSourceTBD.FilePath = "" Then
                        ' Overwrites any copy left in the run directory by an earlier generation
                        ' of the same file.
                        File.Copy(sSourceSet.SourceTBD.FilePath, actual_Tbd, True)
                    Else
                        File.Copy(sSourceSet.PCMSourceTBD.FilePath, actual_Tbd, True)
                    End If
                    ' The BuildingSet is recorded before the copy is opened or changed. A later
                    ' failure or cancellation therefore leaves the entry pointing at an unmodified
                    ' or partly processed file.
                    Dim bld As New BuildingSet
                    bld.SourceSet = sSourceSet
                    bld.TBDFile = New FileDetails(actual_Tbd)
                    Project.CurrentRun.ActualFileSet.BuildingSet.Add(bld)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    ' The copy must be openable before the COM object tries it.
                    If EDSL.Controls.FileAccess.TryOpenFile(actual_Tbd) = False Then
                        Return False
                    End If

                    part = 2004

                    ' Creation goes through Retry.RetryAction rather than a single call. An open
                    ' result of 0 signals failure; on that early return the Finally block still
                    ' releases the COM object.
                    g = New COMObject(Of ITBD)
                    Retry.RetryAction(AddressOf g.Create, 5, 100)
                    If g.Obj.open(actual_Tbd) = 0 Then
                        Return False
                    End If

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    Dim bd As TBD.Building = g.Obj.Building
                    ' Existing design days are cleared before the adjustment steps, and
                    ' CreateNCMHeatingDesignDay runs at the end of the sequence.
                    bd.ClearDesignDays()

                    ' The coefficient file name is appended to the SourceTBD folder, which is its
                    ' FilePath with FileName removed. That folder comes from SourceTBD even when
                    ' the copy came from PCMSourceTBD. When the file exists it is copied into the
                    ' run directory under the same name; a missing file is skipped without error.
                    If bd.GetGeneralDetails.windPressureCoeffFile <> "" Then
                        Dim prmFilename_1 As String = _
                        Replace(sSourceSet.SourceTBD.FilePath, sSourceSet.SourceTBD.FileName, "", 1, -1, CompareMethod.Text) & bd.GetGeneralDetails.windPressureCoeffFile
                        If File.Exists(prmFilename_1) Then
                            Dim TgtFilename_1 As String = _
                            Project.CurrentRun.RunDirectory & IO.Path.DirectorySeparatorChar & bd.GetGeneralDetails.windPressureCoeffFile
                            File.Copy(prmFilename_1, TgtFilename_1, True)
                        End If
                    End If


                    ' The following steps run in a fixed order on the same Building. Each one
                    ' receives the Building as already changed by the steps before it, so
                    ' reordering them changes the input each step sees.
                    part = 2005
                    sMessage = "Setting Internal Conditions by System Type"
                    If Not bgw Is Nothing Then
                        bgw.ReportProgress(2, sMessage)
                        ' A -1 report carries a two-item Collection: the display text first, then
                        ' a numeric code.
                        Dim sacommand As New Collection
                        sacommand.Add("Setting internal conditions")
                        sacommand.Add(21)
                        bgw.ReportProgress(-1, sacommand)
                    End If
                    If bgw.CancellationPending = True Then
                        Return False
                    End If
                    part = 2009
                    ' Receives the worker, unlike the later AdjustICDesign and CalcBuildingAlpha
                    ' calls.
                    ICBySystemType(bd, sSourceSet, bgw)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    part = 2011
                    sMessage = "Setting Internal Conditions by Daylight Strategy"
                    If Not bgw Is Nothing Then bgw.ReportProgress(3, sMessage)
                    ICByDaylightStrategy(bd, sSourceSet, bgw)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    sMessage = "Setting Daylight Factors"
                    If Not bgw Is Nothing Then
                        bgw.ReportProgress(4, sMessage)
                        Dim sacommand As New Collection
                        sacommand.Add("Setting daylight factors")
                        sacommand.Add(22)
                        bgw.ReportProgress(-1, sacommand)
                    End If
                    part = 2015
                    ' Only writes daylight factor values into the Building; unlike the reference
                    ' path, no CalcDF call comes before it here.
                    SetDFTBDValues(bd, BuildFileType.Design, sSourceSet, bgw)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    sMessage = "Adjusting Lighting Gain"
                    If Not bgw Is Nothing Then bgw.ReportProgress(6, sMessage)
                    part = 2018
                    ICAdjustLightingGain(bd, BuildFileType.Design, sSourceSet, bgw)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    sMessage = "Adjusting Design Internal Conditions"
                    If Not bgw Is Nothing Then
                        bgw.ReportProgress(8, sMessage)
                        Dim sacommand As New Collection
                        sacommand.Add("Adjusting internal conditions")
                        sacommand.Add(24)
                        bgw.ReportProgress(-1, sacommand)
                    End If
                    part = 2021
                    ' Design-specific adjustment of internal conditions, applied after the
                    ' lighting gain has been adjusted.
                    AdjustICDesign(bd, sSourceSet)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    sMessage = "Calculating Building Alpha"
                    If Not bgw Is Nothing Then
                        bgw.ReportProgress(10, sMessage)
                        Dim sacommand As New Collection
                        sacommand.Add("Calculating building alpha")
                        sacommand.Add(23)
                        bgw.ReportProgress(-1, sacommand)
                    End If
                    part = 2022
                    CalcBuildingAlpha(bd, BuildFileType.Design, sSourceSet)
                    If bgw.CancellationPending = True Then
                        Return False
                    End If


                    sMessage = "Performing External Zone Check"
                    If Not bgw Is Nothing Then bgw.ReportProgress(12, sMessage)
                    Dim hasExtZones As Boolean = sSourceSet.HasExternalZones

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    sMessage = "Creating NCM Design Day"
                    If Not bgw Is Nothing Then
                        bgw.ReportProgress(14, sMessage)
                        Dim sacommand As New Collection
                        sacommand.Add("Creating NCM design day")
                        sacommand.Add(15)
                        bgw.ReportProgress(-1, sacommand)
                    End If
                    part = 2023
                    ' Runs last, after the design days were cleared at the start of the sequence.
                    CreateNCMHeatingDesignDay(bd)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    ' The Building's changes reach the file only through this save. A cancellation
                    ' or exception before this point leaves the copied file unsaved.
                    g.Obj.save()

                    EDSL.Controls.FileAccess.ClearCOMObject(g.Obj)
                    ' Setting g.Obj to Nothing after release stops the Finally block from
                    ' releasing it a second time.
                    g.Obj = Nothing
                End If
            End If
        Catch ex As Exception
            ' The stage marker goes out as a -10 report and the method returns False. The
            ' completion reports below are skipped, although the Finally still runs.
            bgw.ReportProgress(-10, part)
            Return False
        Finally
            If Not g Is Nothing AndAlso Not g.Obj Is Nothing Then
                EDSL.Controls.FileAccess.ClearCOMObject(g.Obj)
                g.Obj = Nothing
            End If
        End Try


        ' Reached after a full run or when data was not a SourceSet. sMessage then still holds the
        ' last step's status text.
        If Not bgw Is Nothing Then
            bgw.ReportProgress(15, sMessage)
            Dim sacommand As New Collection
            sacommand.Add("Completed")
            sacommand.Add(7)
            bgw.ReportProgress(-1, sacommand)
        End If

        ' Exit Function returns the function's own result, which is never assigned and so is
        ' False. The assignment to b does not change what is returned.
        If bgw.CancellationPending = True Then
            b = False
            Exit Function
        Else
            Return b
        End If
    End Function

    ''' <summary>
    ''' All notional work is delegated. The data, worker, Project, handle and 3D document pass
    ''' unchanged to NotionalGenerationObj, and its Run result is returned.
    ''' </summary>
    Public Function GenerateNotional(ByVal data As Object, _
                                     Optional bgw As BackgroundWorker = Nothing, _
                                     Optional handle As Integer = 0, _
                                     Optional _t3dDoc As TAS3D.T3DDocument = Nothing) As Boolean
        Dim gen As New NotionalGenerationObj(data, bgw, Project, handle, _t3dDoc)
        Return gen.Run()
    End Function

    ''' <summary>
    ''' Produces the reference-case TBD from a SourceSet's NotionalTBD, using the same copy, open,
    ''' step, save and release path as GenerateActual. An exception here only sets b to False, so
    ''' completion is still reported before False is returned.
    ''' </summary>
    Public Function GenerateReference(ByVal data As Object, Optional bgw As BackgroundWorker = Nothing) As Boolean
        ' Starts at 2043, so a failure before the COM object is created is reported under that
        ' stage.
        Dim part As Integer = 2043
        Dim b As Boolean = True
        Dim sMessage As String = ""
        Dim g As COMObject(Of ITBD) = Nothing
        If bgw Is Nothing Then bgw = New BackgroundWorker With {.WorkerReportsProgress = True}

        Try


            sMessage = "Opening TBD File"
            If Not bgw Is Nothing Then bgw.ReportProgress(1, sMessage)

            If bgw.CancellationPending = True Then
                Return False
            End If

            If data.GetType Is GetType(SourceSet) Then
                Dim sSourceSet As SourceSet = CType(data, SourceSet)

                ' Cleans ReferenceFileSet instead of ActualFileSet. Whether the identity test runs
                ' depends on Project.Building.SourceSets having items.
                For i As Integer = Project.CurrentRun.ReferenceFileSet.BuildingSet.Count - 1 To 0 Step -1
                    Dim bRemove As Boolean = False
                    Dim bSet As BuildingSet = Project.CurrentRun.ReferenceFileSet.BuildingSet.Item(i)
                    For Each c As SourceSet In Project.Building.SourceSets
                        If bSet.SourceSet Is sSourceSet Then
                            bRemove = True
                            Exit For
                        End If
                    Next

                    If bRemove = True Then
                        Project.CurrentRun.ReferenceFileSet.BuildingSet.Remove(bSet)
                    End If
                Next


                If Not sSourceSet Is Nothing Then

                    'copy the design tbd file to the run directory and open it
                    If EDSL.Controls.FileAccess.TryOpenFile(sSourceSet.NotionalTBD.FilePath) = False Then
                        Return False
                    End If

                    ' A notional path ending "\Office.tbd" becomes "Office_reference.tbd" in the
                    ' run directory. The ".tbd" match is case-insensitive and applies to every
                    ' occurrence.
                    Dim reference_Tbd As String = Replace(sSourceSet.NotionalTBD.FilePath, ".tbd", "_reference.tbd", 1, -1, CompareMethod.Text)
                    Dim tempArray() As String = reference_Tbd.Split(IO.Path.DirectorySeparatorChar)
                    Dim referenceTbdFileName As String = tempArray(tempArray.Length - 1)
                    reference_Tbd = Project.CurrentRun.RunDirectory & IO.Path.DirectorySeparatorChar & referenceTbdFileName

                    'copy the tbd file and add to collection
                    File.Copy(sSourceSet.NotionalTBD.FilePath, reference_Tbd, True)
                    Dim bld As New BuildingSet
                    bld.SourceSet = sSourceSet
                    ' Sets the path on the BuildingSet's existing TBDFile rather than creating a
                    ' new FileDetails as GenerateActual does.
                    bld.TBDFile.FilePath = reference_Tbd
                    Project.CurrentRun.ReferenceFileSet.BuildingSet.Add(bld)

                    If EDSL.Controls.FileAccess.TryOpenFile(reference_Tbd) = False Then
                        Return False
                    End If

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    ''''''''''''''''''''''SECTION 2000''''''''''''''''''''

                    part = 2044

                    g = New COMObject(Of ITBD)
                    Retry.RetryAction(AddressOf g.Create, 5, 100)
                    ' On a failed open the COM object is released here and the user is told by
                    ' message box before False is returned. The Finally then finds g.Obj as
                    ' Nothing.
                    If (g.Obj.open(reference_Tbd) = 0) Then
                        EDSL.Controls.FileAccess.ClearCOMObject(g.Obj)
                        g.Obj = Nothing
                        MsgBox("Unable to open reference tbd file.", MsgBoxStyle.OkOnly, "Error")
                        Return False
                    End If
                    Dim bd As TBD.Building = g.Obj.Building

                    ' Design days are cleared before the steps, and the design day is created
                    ' again at the end.
                    bd.ClearDesignDays

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    ' Reference order: airscoops, building elements, internal conditions by system
                    ' type, daylight factor calculation then writing, lighting gain, reference
                    ' adjustment, alpha, design day.
                    sMessage = "Removing Airscoops"
                    part = 2045
                    If Not bgw Is Nothing Then bgw.ReportProgress(2, sMessage)
                    CheckAirscoops(bd)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    sMessage = "Setting Reference Building Elements"
                    If Not bgw Is Nothing Then
                        bgw.ReportProgress(3, sMessage)
                        Dim sacommand As New Collection
                        sacommand.Add("Setting building elements")
                        sacommand.Add(26)
                        bgw.ReportProgress(-1, sacommand)
                    End If
                    part = 2046
                    ReferenceBE(bd, sSourceSet)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If


                    sMessage = "Setting Internal Conditions by System Type"
                    If Not bgw Is Nothing Then
                        bgw.ReportProgress(4, sMessage)
                        Dim sacommand As New Collection
                        sacommand.Add("Setting internal conditions")
                        sacommand.Add(21)
                        bgw.ReportProgress(-1, sacommand)
                    End If
                    part = 2047
                    ' The reference path splits internal conditions by system type only, whereas
                    ' the actual path uses ICBySystemType and then ICByDaylightStrategy.
                    ICBySystemTypeOnly(bd, sSourceSet)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    sMessage = "Calculating Daylight Factors"
                    If Not bgw Is Nothing Then
                        bgw.ReportProgress(6, sMessage)
                        Dim sacommand As New Collection
                        sacommand.Add("Calculating daylight factors")
                        sacommand.Add(22)
                        bgw.ReportProgress(-1, sacommand)
                    End If
                    part = 2048
                    ' Here daylight factors are calculated with CalcDF before SetDFTBDValues
                    ' writes them to the Building.
                    CalcDF(bd, BuildFileType.Reference, sSourceSet)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If
                    part = 2049

                    sMessage = "Setting Daylight Factors"
                    If Not bgw Is Nothing Then bgw.ReportProgress(7, sMessage)
                    ' No cancellation check follows this step; the next one is checked after
                    ' ICAdjustLightingGain.
                    SetDFTBDValues(bd, BuildFileType.Reference, sSourceSet, bgw)


                    sMessage = "Adjusting Internal Conditions by Lighting Gain"
                    If Not bgw Is Nothing Then
                        bgw.ReportProgress(8, sMessage)
                        Dim sacommand As New Collection
                        sacommand.Add("Adjusting internal conditions")
                        sacommand.Add(24)
                        bgw.ReportProgress(-1, sacommand)
                    End If
                    part = 2050
                    ICAdjustLightingGain(bd, BuildFileType.Reference, sSourceSet, bgw)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    part = 2051
                    sMessage = "Adjusting Internal Conditions for Reference"
                    If Not bgw Is Nothing Then bgw.ReportProgress(10, sMessage)
                    AdjustICReference(bd, sSourceSet)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    sMessage = "Calculating Building Alpha"
                    If Not bgw Is Nothing Then
                        bgw.ReportProgress(12, sMessage)
                        Dim sacommand As New Collection
                        sacommand.Add("Calculating building alpha")
                        sacommand.Add(23)
                        bgw.ReportProgress(-1, sacommand)
                    End If
                    part = 2052
                    CalcBuildingAlpha(bd, BuildFileType.Reference, sSourceSet)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If

                    sMessage = "Creating NCM Design Day"
                    If Not bgw Is Nothing Then
                        bgw.ReportProgress(14, sMessage)
                        Dim sacommand As New Collection
                        sacommand.Add("Creating NCM design day")
                        sacommand.Add(15)
                        bgw.ReportProgress(-1, sacommand)
                    End If
                    part = 2053
                    CreateNCMHeatingDesignDay(bd)

                    If bgw.CancellationPending = True Then
                        Return False
                    End If


                    g.Obj.save()

                    EDSL.Controls.FileAccess.ClearCOMObject(g.Obj)
                    g.Obj = Nothing
                End If

            End If
        Catch ex As Exception
            ' The stage marker is reported and b is cleared. Execution then continues to the
            ' completion reports, so the method returns False.
            bgw.ReportProgress(-10, part)
            b = False

        Finally
            If Not g Is Nothing AndAlso Not g.Obj Is Nothing Then
                EDSL.Controls.FileAccess.ClearCOMObject(g.Obj)
                g.Obj = Nothing
            End If
        End Try


        If Not bgw Is Nothing Then
            bgw.ReportProgress(15, sMessage)
            Dim sacommand As New Collection
            sacommand.Add("Completed")
            sacommand.Add(7)
            bgw.ReportProgress(-1, sacommand)
        End If

        ' Exit Function returns the unassigned function result, which is False.
        If bgw.CancellationPending = True Then
            b = False
            Exit Function
        Else
            Return b
        End If

    End Function

    ''' <summary>
    ''' Splits each internal condition so that every copy serves zones of one system type. For each
    ''' condition, the first loop keeps the first importable zone of each distinct type in zoneList.
    ''' Each entry after the first then gets a copy of the condition, and the matching zones are
    ''' moved onto that copy. Zones of the first listed type stay on the original condition.
    ''' </summary>
    Private Sub ICBySystemTypeOnly(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet)
        Dim tbdZone As TBD.zone
        Dim tbdIC As TBD.InternalCondition
        Dim newIC As TBD.InternalCondition
        Dim tpdxZone As TPDx.Zone
        Dim zoneList As System.Collections.ObjectModel.Collection(Of TPDx.Zone)

        Dim icIndex As Integer = 0
        ' Conditions and their zones are enumerated by index until GetIC or GetZone returns
        ' Nothing.
        Do While Not tbdBuilding.GetIC(icIndex) Is Nothing
            tbdIC = tbdBuilding.GetIC(icIndex)
            zoneList = New System.Collections.ObjectModel.Collection(Of TPDx.Zone)

            'collect one zone per distinct system type
            Dim zoneIndex As Integer = 0
            ' Collection phase: zoneList ends with one representative zone per system type, in the
            ' order they are first met.
            Do While Not tbdIC.GetZone(zoneIndex) Is Nothing
                tbdZone = tbdIC.GetZone(zoneIndex)
                ' Zones rejected by ZoneOKToImport are neither grouped nor moved.
                If Not ZoneOKToImport(tbdZone) Then
                    zoneIndex += 1
                Else
                    tpdxZone = TPDxSourceField.ZoneByGUID(tbdZone.GUID)
                    ' A zone with no matching TPDx zone is reported, left out of every group, and
                    ' stays on the original condition.
                    If tpdxZone Is Nothing Then
                        MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & tbdIC.name & "' not found in zones list.", MsgBoxStyle.OkOnly, "Error")
                    Else
                        Dim bFound As Boolean = False
                        For k As Integer = 0 To zoneList.Count - 1
                            ' A zone without a System gets -1 cast to SystemType. All such zones
                            ' therefore form one group, which never matches a zone that has a
                            ' System.
                            Dim listType As TPDx.tpdxEnums.SystemType = CType(-1, TPDx.tpdxEnums.SystemType)
                            Dim zoneType As TPDx.tpdxEnums.SystemType = CType(-1, TPDx.tpdxEnums.SystemType)
                            If Not zoneList(k).System Is Nothing Then
                                listType = zoneList(k).System.Type
                            End If
                            If Not tpdxZone.System Is Nothing Then
                                zoneType = tpdxZone.System.Type
                            End If
                            If listType = zoneType Then
                                bFound = True
                                Exit For
                            End If
                        Next
                        If Not bFound Then
                            zoneList.Add(tpdxZone)
                        End If
                    End If
                    zoneIndex += 1
                End If
            Loop

            'create a copy of the internal condition for each further system type
            For k As Integer = 0 To zoneList.Count - 1
                ' Example: zones A and B of type X, C with no System, and D of type Y give
                ' zoneList = [A, C, D]. The original condition keeps A and B, copy k=1 takes C,
                ' and copy k=2 takes D.
                If k <> 0 Then
                    ' AddIC is given the original condition, and the copy's name gets a suffix
                    ' from the condition and group indexes. For example, condition index 0 and k=2
                    ' append "_st_0-2".
                    newIC = tbdBuilding.AddIC(tbdIC)
                    newIC.name = newIC.name & "_st_" & CStr(icIndex) & "-" & CStr(k)
                    ' Rescans the original condition's zones from the start for each group.
                    zoneIndex = 0
                    Do While Not tbdIC.GetZone(zoneIndex) Is Nothing
                        tbdZone = tbdIC.GetZone(zoneIndex)
                        If Not ZoneOKToImport(tbdZone) Then
                            zoneIndex += 1
                        Else
                            tpdxZone = TPDxSourceField.ZoneByGUID(tbdZone.GUID)
                            If tpdxZone Is Nothing Then
                                MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & tbdIC.name & "' not found in zones list.", MsgBoxStyle.OkOnly, "Error")
                                zoneIndex += 1
                            Else
                                Dim listType As TPDx.tpdxEnums.SystemType = CType(-1, TPDx.tpdxEnums.SystemType)
                                Dim zoneType As TPDx.tpdxEnums.SystemType = CType(-1, TPDx.tpdxEnums.SystemType)
                                If Not zoneList(k).System Is Nothing Then
                                    listType = zoneList(k).System.Type
                                End If
                                If Not tpdxZone.System Is Nothing Then
                                    zoneType = tpdxZone.System.Type
                                End If
                                If listType = zoneType Then
                                    ' The zone is assigned to the copy and unassigned from the
                                    ' original. zoneIndex is not advanced, so the loop relies on
                                    ' the unassignment dropping the zone from the original's list;
                                    ' otherwise the same index would be visited again.
                                    tbdZone.AssignIC(newIC, True)
                                    tbdZone.AssignIC(tbdIC, False)
                                Else
                                    zoneIndex += 1
                                End If
                            End If
                        End If
                    Loop
                End If
            Next

            ' Moves to the next condition in the building's list.
            icIndex += 1
        Loop
    End Sub

End Class
