' Holds one set of inputs and results for a run: a model template, three file records, a
' collection of building sets and a result set, with a link back to the owning Run. The copy
' constructor rebuilds each part against a new run and rebases the files into that run's
' directory. RetrieveTSDData opens every TSD file of every building set through a COM document. It
' sums per-zone daily results into two hourly series for the year and writes them into ResultSet
' as lighting, equipment and demand entries. Whether this is the run's Actual, Notional or
' Reference set decides the extra solar-gain work and the monitoring flag.
Imports TPDx2021

<ComClass()> _
Public Class FileSet
    Implements TPDx2021.IXmlSerialise
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Used by Run's lazy getters so the new set knows its run. The parameterless constructor
    ''' leaves ParentRun empty until it is assigned, as Run.Serialise does after reading.
    ''' </summary>
    Public Sub New(parent As Run)
        parentRunField = parent
    End Sub

    Public Shared ReadOnly Property CurrentSavingFileSet As FileSet
        Get
            Return CurrentSavingFileSetField
        End Get
    End Property

    Private Shared CurrentSavingFileSetField As FileSet = Nothing
    Public Sub Serialise(node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        ' Publishes this instance through CurrentSavingFileSet while its parts are serialised, and
        ' clears it again at the end.
        CurrentSavingFileSetField = Me
        node.Serialise("TPDxTemplate", TPDxTemplateField)
        node.Serialise("TPDFile", TPDFileField)
        node.Serialise("BRUKLIMPFile", BRUKLIMPFileField)
        node.Serialise("EPCIMPFile", EPCIMPFileField)
        node.Serialise("BuildingSet", BuildingSetField)
        ' Unlike the plain Serialise calls above, ResultSet goes through a call typed with both
        ' ResultSet_v1 and ResultSet and given both element names.
        node.SerialiseAndEvolveIfNeeded(Of ResultSet_v1, ResultSet)("ResultSet", "ResultSet_v1", ResultSetField)
        CurrentSavingFileSetField = Nothing
    End Sub

    Public Sub New(toCopy As FileSet, parent As Run)
        parentRunField = parent
        ' This dictionary is filled while the template is cloned and then handed to the ResultSet
        ' copy, so the template must be cloned first. It stays empty when there is no template.
        Dim Source_Actual_localFuelSources = New Dictionary(Of IFuelSource, IFuelSource)
        If Not toCopy.TPDxTemplate Is Nothing Then
            Me.TPDxTemplate = toCopy.TPDxTemplate.Clone(Source_Actual_localFuelSources)
        End If


        ' Only the file name is kept. The copy points at a file of that name in the new run's
        ' directory and reads its modification time from disk. The getters on toCopy create empty
        ' records whose FileName is "", so missing files are skipped.
        If Not toCopy.TPDFile.FileName = "" Then Me.TPDFile = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.TPDFile.FileName)
        If Not toCopy.BRUKLIMPFile.FileName = "" Then Me.BRUKLIMPFile = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.BRUKLIMPFile.FileName)
        If Not toCopy.EPCIMPFile.FileName = "" Then Me.EPCIMPFile = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.EPCIMPFile.FileName)

        Dim newBS As BuildingSet
        ' Each building set is copied against the new parent run.
        For Each bs In toCopy.BuildingSet
            newBS = New BuildingSet(bs, parent)
            Me.BuildingSet.Add(newBS)
        Next

        If Not toCopy.ResultSet Is Nothing Then
            Me.ResultSet = New ResultSet(toCopy.ResultSet, parent, Source_Actual_localFuelSources)
        End If

    End Sub
    Private parentRunField As Run
    Public Property ParentRun As Run
        Get
            Return parentRunField
        End Get
        Set(value As Run)
            parentRunField = value
        End Set
    End Property

    Private TPDxTemplateField As TPDx2021.Model

    Private EPCIMPFileField As FileDetails
    Public Property EPCIMPFile As FileDetails
        Get
            ' This getter never returns Nothing, because a missing record is created empty on
            ' first read; the other two file getters do the same.
            If EPCIMPFileField Is Nothing Then EPCIMPFileField = New FileDetails
            Return EPCIMPFileField
        End Get
        Set(value As FileDetails)
            EPCIMPFileField = value
        End Set
    End Property
    Private BRUKLIMPFileField As FileDetails
    Public Property BRUKLIMPFile As FileDetails
        Get
            If BRUKLIMPFileField Is Nothing Then BRUKLIMPFileField = New FileDetails
            Return BRUKLIMPFileField
        End Get
        Set(value As FileDetails)
            BRUKLIMPFileField = value
        End Set
    End Property
    Private TPDFileField As FileDetails
    Public Property TPDFile As FileDetails
        Get
            If TPDFileField Is Nothing Then TPDFileField = New FileDetails
            Return TPDFileField
        End Get
        Set(value As FileDetails)
            TPDFileField = value
        End Set
    End Property

    Private BuildingSetField As New Collections.ObjectModel.Collection(Of BuildingSet)
    Public Property BuildingSet As Collections.ObjectModel.Collection(Of BuildingSet)
        Get
            Return BuildingSetField
        End Get
        Set(value As Collections.ObjectModel.Collection(Of BuildingSet))
            BuildingSetField = value
        End Set
    End Property

    Public Property TPDxTemplate As TPDx2021.Model
        Get
            Return TPDxTemplateField
        End Get
        Set(value As TPDx2021.Model)
            TPDxTemplateField = value
        End Set
    End Property

    Private ResultSetField As ResultSet
    Public Property ResultSet As ResultSet
        Get
            Return ResultSetField
        End Get
        Set(value As ResultSet)
            ResultSetField = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the hourly lighting and equipment results from the TSD files. Every cancellation
    ''' check, and a failed read-only open, returns without adding results, after the clearing below
    ''' has already run. Any exception is caught: the COM document is released and a message box
    ''' names the last storedStep.
    ''' </summary>
    Public Sub RetrieveTSDData(Optional bgw As System.ComponentModel.BackgroundWorker = Nothing)
        Dim bi As TSD.TSDDocument
        Dim storedStep As String = ""
        Dim currentZone As Zone
        Try
            'open tsd
            If Not bgw Is Nothing Then
                If bgw.CancellationPending Then
                    EDSL.Controls.FileAccess.ClearCOMObject(bi)
                    bi = Nothing : Exit Sub
                End If
            End If
            If Me.ResultSet Is Nothing Then Me.ResultSet = New ResultSet
            storedStep = "preparing variables"
            Me.ResultSet.Lighting.Clear()
            Me.ResultSet.Equipment.Clear()
            ' Walks backwards so that removing an item does not shift the ones still to be
            ' visited. Only Lighting and Equipment demand items are removed.
            For i = Me.ResultSet.Demand.Count - 1 To 0 Step -1
                Dim d As DemandItem = Me.ResultSet.Demand(i)
                If d.Type = DemandType.Equipment Or d.Type = DemandType.Lighting Then Me.ResultSet.Demand.Remove(d)
            Next
            Dim lightData As New ResultItem
            Dim equipData As New ResultItem
            Dim thisRun As Run = Me.ParentRun
            ' Gives 8760 hourly slots (upper bound 8759), one per hour of a 365-day year, summed
            ' across all zones and files.
            Dim lightvals(8759) As Single
            Dim equipvals(8759) As Single
            Dim locIndex As Integer
            For i = 0 To 8759
                lightvals(i) = 0
                equipvals(i) = 0
            Next

            For Each bSet As BuildingSet In Me.BuildingSet
                If Not bgw Is Nothing Then
                    If bgw.CancellationPending Then
                        EDSL.Controls.FileAccess.ClearCOMObject(bi)
                        bi = Nothing : Exit Sub
                    End If
                End If
                For Each tsdFile As FileDetails In bSet.TSDFiles
                    If Not bgw Is Nothing Then
                        If bgw.CancellationPending Then
                            EDSL.Controls.FileAccess.ClearCOMObject(bi)
                            bi = Nothing : Exit Sub
                        End If
                    End If
                    ' A file that cannot be opened ends the whole method, not just the work on
                    ' this file.
                    If Not EDSL.Controls.FileAccess.TryOpenFileReadOnly(tsdFile.FilePath, Project.AutomatedTest) Then Exit Sub
                    storedStep = "opening tsd: " & tsdFile.FilePath
                    bi = Nothing
                    ' Creation of the COM document is retried through RetryAction with the
                    ' arguments 5 and 100.
                    EDSL.Controls.Retry.RetryAction(Sub() bi = New TSD.TSDDocumentClass, 5, 100)

                    If Not bgw Is Nothing Then
                        If bgw.CancellationPending Then
                            EDSL.Controls.FileAccess.ClearCOMObject(bi)
                            bi = Nothing : Exit Sub
                        End If
                    End If
                    bi.openReadOnly(tsdFile.FilePath)

                    If Not bgw Is Nothing Then
                        If bgw.CancellationPending Then
                            EDSL.Controls.FileAccess.ClearCOMObject(bi)
                            bi = Nothing : Exit Sub
                        End If
                    End If
                    storedStep = "retrieving zone data"
                    Dim simD As TSD.BuildingData = bi.SimulationData.GetBuildingData


                    ' Called once per TSD file, before any of its zones is checked against
                    ' System.ExcludeFromExport.
                    Me.ParentRun.Parent.Building.ExcludeNonShellAsBuiltSystems(Me.ParentRun.Parent.Building.TPDxSource)
                    For dayOfYear = 1 To 365

                        If Not bgw Is Nothing Then
                            If bgw.CancellationPending Then
                                EDSL.Controls.FileAccess.ClearCOMObject(bi)
                                bi = Nothing : Exit Sub
                            End If
                        End If
                        Dim zoneNumber As Integer = 1
                        ' Zones are numbered from 1 and read until GetZoneData returns Nothing.
                        Do While Not simD.GetZoneData(zoneNumber) Is Nothing
                            Dim simDZ As TSD.ZoneData = simD.GetZoneData(zoneNumber)
                            Dim zoneguid As String = simDZ.zoneGUID
                            Dim currentzoneonRun As TPDx2021.Zone = Me.ParentRun.Parent.Building.TPDxSource.ZoneByGUID(zoneguid)
                            ' Every simulated zone must exist by GUID in the building's
                            ' TPDxSource. Otherwise the exception ends processing through the
                            ' Catch below.
                            If currentzoneonRun Is Nothing Then
                                Throw New Exception("Zone """ & simDZ.Name & """ is present in the Notional Source TBD but not in the Actual Source TBD.")
                            Else
                                ' Zones with no system, or with ExcludeFromExport set, contribute
                                ' nothing.
                                If currentzoneonRun.System Is Nothing Then

                                ElseIf currentzoneonRun.System.ExcludeFromExport Then

                                Else
                                    If Not bgw Is Nothing Then
                                        If bgw.CancellationPending Then
                                            EDSL.Controls.FileAccess.ClearCOMObject(bi)
                                            bi = Nothing : Exit Sub
                                        End If
                                    End If

                                    currentZone = bSet.SourceSet.ZoneByGUID(simDZ.zoneGUID)
                                    ' For the Actual set, a zone's ActualSolarGain is reset on day
                                    ' 1 of each TSD file that contains it. It is then summed from
                                    ' result 7 over days 91 to 273 inclusive.
                                    If dayOfYear = 1 AndAlso Me Is thisRun.ActualFileSet AndAlso Not currentZone Is Nothing Then currentZone.ActualSolarGain = 0


                                    ' Results 8, 15 and 19 are read once per day and indexed below
                                    ' by hour, 1 to 24.
                                    Dim tempVals As System.Array = simDZ.GetDailyZoneResult(dayOfYear, 8)
                                    Dim dailyLightVals As System.Array = simDZ.GetDailyZoneResult(dayOfYear, 15)
                                    Dim dailyEquipVals As System.Array = simDZ.GetDailyZoneResult(dayOfYear, 19)
                                    Dim beamSolarFluxVals As System.Array = Nothing
                                    Dim doSetActualSolarGain As Boolean = False
                                    If dayOfYear >= 91 AndAlso dayOfYear <= 273 AndAlso Me Is thisRun.ActualFileSet AndAlso Not currentZone Is Nothing Then
                                        beamSolarFluxVals = simDZ.GetDailyZoneResult(dayOfYear, 7)
                                        doSetActualSolarGain = True
                                    End If
                                    For hour As Integer = 1 To 24
                                        ' Day and hour map to a year slot: day 2 hour 1 gives
                                        ' locIndex 25, which is slot 24, and day 365 hour 24 gives
                                        ' 8760, which is slot 8759. Each value is scaled by the
                                        ' zone system's Multiplicity. lightvals takes result 8,
                                        ' and equipvals takes the sum of results 15 and 19.
                                        locIndex = hour + ((dayOfYear - 1) * 24)
                                        lightvals(locIndex - 1) += tempVals(hour) * currentzoneonRun.System.Multiplicity
                                        equipvals(locIndex - 1) += (dailyLightVals(hour) + dailyEquipVals(hour)) * currentzoneonRun.System.Multiplicity
                                        If doSetActualSolarGain Then
                                            currentZone.ActualSolarGain += beamSolarFluxVals(hour)
                                        End If
                                    Next
                                End If
                            End If
                            zoneNumber += 1
                        Loop
                    Next
                    EDSL.Controls.FileAccess.ClearCOMObject(bi)
                    bi = Nothing
                Next

            Next

            If Not bgw Is Nothing Then
                If bgw.CancellationPending Then
                    EDSL.Controls.FileAccess.ClearCOMObject(bi)
                    bi = Nothing : Exit Sub
                End If
            End If


            storedStep = "saving tsd load data"
            Dim lightvalscast(8759) As Single
            Dim equipvalscast(8759) As Single
            ' The demand items receive element copies, so they do not share arrays with the
            ' ResultItems, which keep the originals.
            lightvals.CopyTo(lightvalscast, 0)
            equipvals.CopyTo(equipvalscast, 0)
            lightData.HourlyValues = lightvals
            ' The monitoring flag depends on which of the run's three sets this is. A set that is
            ' none of them keeps the ResultItem's default.
            If Me Is thisRun.ActualFileSet Then
                lightData.HVACMonitoring = thisRun.Parent.BRUKLData.Check2.LIGHT_METERING
            ElseIf Me Is thisRun.NotionalFileSet Then
                lightData.HVACMonitoring = True
            ElseIf Me Is thisRun.ReferenceFileSet Then
                lightData.HVACMonitoring = False
            End If
            equipData.HourlyValues = equipvals

            Dim lightDem As New DemandItem(DemandType.Lighting)
            lightDem.HourlyValues = lightvalscast
            Me.ResultSet.Demand.Add(lightDem)
            Dim equipDem As New DemandItem(DemandType.Equipment)
            equipDem.HourlyValues = equipvalscast
            Me.ResultSet.Demand.Add(equipDem)

            storedStep = "saving tsd load data"

            Me.ResultSet.Lighting.Add(lightData)
            Me.ResultSet.Equipment.Add(equipData)

        Catch ex As Exception
            EDSL.Controls.FileAccess.ClearCOMObject(bi)
            bi = Nothing
            MsgBox("failed at step: " & storedStep & ", Error: " & ex.Message, vbOKOnly, "Error")
        End Try
    End Sub

End Class
