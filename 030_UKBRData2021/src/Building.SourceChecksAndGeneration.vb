' Validates a source TBD building model before import and turns a source set into the
' actual-building TBD used for a run, while notional generation is handed to a separate generation
' object. The checks walk the TBD's indexed collections (building elements, zone groups, zones,
' internal conditions, day types) by calling GetX(i) until it returns Nothing. They report through
' a BackgroundWorker, with progress -2 when a check fails and -3 for notices; isSourceTBDOkay
' falls back to Project.LastError when there is no worker. GenerateActual copies the source or PCM
' TBD into the run directory, registers it as a BuildingSet of the run, and opens the copy. It
' then runs a fixed sequence of internal-condition, daylight, lighting, alpha, design-day and
' bridging stages on that copy, saves it once, and sets an error code before each stage and polls
' cancellation between stages.
Imports VB = Microsoft.VisualBasic

Imports System.ComponentModel
Imports System.Threading
Imports EDSL.Controls
Imports TPDx2021
Imports TPDx2021.Attributes

Imports TPD
Imports TCD
Imports UKBR = UKBRData2021

Imports Microsoft.VisualBasic.ControlChars
Imports System.Reflection
Imports System.IO
Imports System.Collections.Concurrent

Partial Public Class Building

    ''' <summary>
    ''' Holds notional constructions keyed by string; NotionalConstructionsDict hands out and
    ''' replaces this same instance with no copying or validation.
    ''' </summary>
    Private _NotionalConstructionsDict As ConcurrentDictionary(Of String, Global.TCD.Construction)
    ''' <summary>
    ''' Holds reference constructions keyed by string, exposed unchanged through
    ''' ReferenceConstructionsDict in the same way as the notional dictionary.
    ''' </summary>
    Private _ReferenceConstructionsDict As ConcurrentDictionary(Of String, Global.TCD.Construction)
    ''' <summary>
    ''' Backing field for the TCD property, which returns and replaces this same wrapper instance.
    ''' </summary>
    Private _TCD As TCDWrapper

#Region "Non-serialized Properties"
    Public Property NotionalConstructionsDict As ConcurrentDictionary(Of String, Global.TCD.Construction)
        Get
            Return _NotionalConstructionsDict
        End Get
        Set(value As ConcurrentDictionary(Of String, Global.TCD.Construction))
            _NotionalConstructionsDict = value
        End Set
    End Property

    Public Property ReferenceConstructionsDict As ConcurrentDictionary(Of String, Global.TCD.Construction)
        Get
            Return _ReferenceConstructionsDict
        End Get
        Set(value As ConcurrentDictionary(Of String, Global.TCD.Construction))
            _ReferenceConstructionsDict = value
        End Set
    End Property

    Public Property TCD As TCDWrapper
        Get
            Return _TCD
        End Get
        Set(value As TCDWrapper)
            _TCD = value
        End Set
    End Property

    ''' <summary>
    ''' GenerateActual stores the caught exception here on failure and does not clear it on success,
    ''' so the value may belong to an earlier failed run.
    ''' </summary>
    Public ReadOnly Property LastException As Exception
        Get
            Return lastExceptionField
        End Get
    End Property
#End Region

#Region "Functions"

    ''' <summary>
    ''' Adjusts the first two thermostat profiles of curIC and warns when a condition that matches a
    ''' known activity no longer has that activity's checksum. Nothing happens when curIC is
    ''' Nothing. The lookup key is the activityID of the condition's internal gain; an ID with no
    ''' activity data skips the checksum test, but the thermostat profiles are still changed.
    ''' </summary>
    Private Sub CheckICForChanges(thread As BackgroundWorker, tbdZone As TBD.zone, curIC As TBD.InternalCondition)
        If curIC Is Nothing = False Then
            'Check if the internal condition has been modified by comparing the internal datachecksum
            Dim myInternalCondition As HelperClasses.ActivityData = UKBRData2021.Project.ActivityLookupv2021(curIC.GetInternalGain().activityID)
            'Thermostat setup
            Dim maxHeatingThermostat = curIC.GetThermostat.GetProfile(1)
            ' Profile 1 is given the fixed value 150 only when its type is something other than a
            ' value profile; a value profile keeps its own value.
            If maxHeatingThermostat.type <> TBD.ProfileTypes.ticValueProfile Then
                maxHeatingThermostat.value = 150
            End If
            Dim MinCoolingThermostat = curIC.GetThermostat.GetProfile(2)
            ' Profile 2 follows the same rule with the fixed value -50.
            If MinCoolingThermostat.type <> TBD.ProfileTypes.ticValueProfile Then
                MinCoolingThermostat.value = -50
            End If
            If myInternalCondition Is Nothing = False Then
                ' Only the computed checksum is upper-cased, so the stored DataChecksum must
                ' already be upper case for an unchanged condition to match; a mismatch only
                ' reports a -3 message and changes nothing.
                If curIC.CalculateDataChecksum.ToUpper <> myInternalCondition.DataChecksum Then
                    thread.ReportProgress(-3, String.Format("{0} is using an NCM internal condition that may have been modified ({1})", tbdZone.name, curIC.name))
                End If
            End If
        End If
    End Sub

    ''' <summary> Makes the air permeability of all zones that share an activity equal to that of the first such zone. </summary>
    Public Sub CheckZonesAirPermConsistentByIC(mySourceSet As SourceSet)
        ' Groups zones by ActivityID, keeping each group in the order the zones appear in
        ' mySourceSet.Zones, so the first listed zone of an activity becomes the reference value.
        Dim newlist As Dictionary(Of Integer, List(Of Zone))
        newlist = New Dictionary(Of Integer, List(Of Zone))
        Dim zonelist As List(Of Zone)
        For Each thiszone In mySourceSet.Zones
            If newlist.ContainsKey(thiszone.ActivityID) Then
                zonelist = newlist(thiszone.ActivityID)
                zonelist.Add(thiszone)
            Else
                zonelist = New List(Of Zone)
                zonelist.Add(thiszone)
                newlist.Add(thiszone.ActivityID, zonelist)
            End If
        Next
        ' Example: zones with activity 5 and permeabilities 3.0, 5.0, 3.0 end as 3.0, 3.0, 3.0; a
        ' group of one zone is left as it is.
        Dim keylist As List(Of Integer) = New List(Of Integer)(newlist.Keys)
        For Each key As Integer In keylist
            zonelist = newlist(key)

            Dim thisacph As Single = 0
            Dim first As Boolean = True
            For Each myzone In zonelist
                If first Then
                    thisacph = myzone.AirPermeability
                    first = False
                Else
                    ' Single values are compared exactly, and only zones that differ are written.
                    If myzone.AirPermeability <> thisacph Then
                        myzone.AirPermeability = thisacph
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary> Can this zone be imported: an output zone whose first internal condition is a listed NCM activity? </summary>
    Public Function ZoneOKToImport(tbdZone As TBD.zone) As Boolean
        ' The result starts True and every rejecting path returns False explicitly, so a zone that
        ' passes all tests falls through with True.
        ZoneOKToImport = True

        If Not tbdZone.output Then
            Return False
        End If

        'Check the internal condition for possible issues - these issues should be flagged on initial import
        Dim curIC As TBD.InternalCondition
        ' Only the condition at index 0 is judged; a zone with no condition is rejected in the
        ' Else branch.
        curIC = tbdZone.GetIC(0)
        If curIC Is Nothing = False Then
            'Check if the internal condition is a listed NCM activity
            Dim myInternalCondition As HelperClasses.ActivityData = UKBRData2021.Project.ActivityLookupv2021(curIC.GetInternalGain().activityID)
            ' A zone is rejected when the activity ID has no entry in the lookup, when the entry
            ' is flagged isNotinNCM, or when the condition name contains any of the three listed
            ' substrings. Contains is a plain substring test, so a name with 13.5 also matches
            ' 3.5.
            If myInternalCondition Is Nothing = True OrElse
                    (myInternalCondition Is Nothing = False AndAlso myInternalCondition.isNotinNCM) OrElse
                    curIC.name.Contains("5.2.7") OrElse
                    curIC.name.Contains("4.1.4") OrElse
                    curIC.name.Contains("3.5") Then
                Return False
            End If
            ' A zone whose fixedConvectionCoefficient equals exactly -4 is rejected as well, even
            ' when its activity is accepted.
            If tbdZone.fixedConvectionCoefficient = -4 Then
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Derives the source set's ShadowStepSize from the building's shade-day values. It sorts them
    ''' in ascending order, then takes the gap between the first value that is not -1 and the value
    ''' after it.
    ''' </summary>
    Public Sub GetShadingInfo(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet)
        Dim i As Integer, i2 As Integer, y As Long
        ' The array is late bound through Object; the code reads and sorts positions 1 to 365
        ' only.
        Dim months As Object = tbdBuilding.GetShadeDays
        i = 1
        ' Bubble sort over positions 1 to 365. Pass i compares neighbours up to position 366 - i,
        ' so after pass i the i largest values sit at the end, and after all passes the range is
        ' ascending.
        Do
            For i2 = 1 To 365 - i
                If (months(i2 + 1) < months(i2)) Then
                    y = months(i2)
                    months(i2) = months(i2 + 1)
                    months(i2 + 1) = y
                End If
            Next i2
            i = i + 1
        Loop Until i > 365
        ' Example: sorted values -1, -1, 4, 8, 12 give a step of 8 - 4 = 4. A first non -1 value
        ' at position 365 has no successor in range, so the loop ends and the step falls back to
        ' 0, as it also does when every value is -1.
        For i = 1 To 365
            If Not months(i) = -1 Then
                If i + 1 < 366 Then
                    mySourceSet.ShadowStepSize = months(i + 1) - months(i)
                    Exit Sub
                End If
            End If
        Next
        mySourceSet.ShadowStepSize = 0
    End Sub
    ''' <summary> Checks and sets whether the TBD has external zones, flagging the matching zones of the source set. </summary>
    ''' <param name="tbdBuilding">The TBD.</param>
    ''' <param name="tbdDoc">TBD Document.</param>
    ''' <param name="mySourceSet">Source set being imported.</param>
    Public Function GetExternalZoneFlag(ByVal tbdBuilding As TBD.Building, ByVal tbdDoc As TBD.TBDDocument, ByVal mySourceSet As SourceSet) As Boolean

        ' This value stays True throughout, so the function's result is always True; the outcome
        ' is written into mySourceSet and its zones instead.
        Dim ZoneParamsValid = True
        Dim i As Integer = 0
        Dim curZone As TBD.zone
        Dim myZone As Zone
        ' Walks the zones by index until GetZone returns Nothing; zones with an empty GUID cannot
        ' be matched to source-set zones and are skipped.
        Do Until tbdBuilding.GetZone(i) Is Nothing
            curZone = tbdBuilding.GetZone(i)
            If Not curZone.GUID = "" Then
                ' A facadeLength of exactly -1 marks the zone as external and sets
                ' HasExternalZones and ReExport on the source set. Neither flag is reset to False
                ' here, so one external zone keeps both set.
                If curZone.facadeLength = -1 Then
                    mySourceSet.HasExternalZones = True
                    mySourceSet.ReExport = True
                    'See if the zone is listed
                    myZone = mySourceSet.ZoneByGUID(curZone.GUID)
                    If myZone Is Nothing = False Then
                        myZone.IsExternal = True
                    End If
                Else
                    ' Zones that are not external are set back to IsExternal = False, so a flag
                    ' left from an earlier pass is corrected. TBD zones with no matching
                    ' source-set zone are ignored.
                    myZone = mySourceSet.ZoneByGUID(curZone.GUID)
                    If myZone Is Nothing = False Then
                        myZone.IsExternal = False
                    End If
                End If
            End If
            i += 1

        Loop
        Return ZoneParamsValid
    End Function
    '''<summary> Returns the last internal condition of a TBD zone. Assigns all DayTypes of dayTypeCol to each internal condition that lacks some. </summary>
    Public Function GetNCMIC(ByVal myBuilding As TBD.Building, ByVal myZone As TBD.zone, ByVal dayTypeCol As List(Of TBD.dayType), ByVal thread As BackgroundWorker) As TBD.InternalCondition
        Dim i As Integer
        Dim dayTypeCounter As Integer
        Dim icZoneCounter As Integer
        Dim curIC As TBD.InternalCondition
        Dim currDayType As TBD.dayType
        Dim returnIC As TBD.InternalCondition = Nothing

        i = 0
        ' For each condition, counts how many of its own day types appear in dayTypeCol; the
        ' condition counts as complete only when that count equals dayTypeCol.Count.
        Do Until myZone.GetIC(i) Is Nothing
            curIC = myZone.GetIC(i)
            icZoneCounter = 0
            dayTypeCounter = 0

            'Test to see whether each daytype included in tbdDayTypeCol is associated with the curIC
            Do Until curIC.GetDayType(dayTypeCounter) Is Nothing
                currDayType = curIC.GetDayType(dayTypeCounter)
                If dayTypeCol.Contains(currDayType) = True Then icZoneCounter += 1
                dayTypeCounter += 1
            Loop

            'If curIC does not have all days required, assign them
            If icZoneCounter <> dayTypeCol.Count Then
                ' Example: dayTypeCol holds 7 day types and the condition has 5 of them plus one
                ' other, so the count is 5, not 7, and all 7 are set; extra day types are not
                ' removed. thread is called directly here, so it must not be Nothing whenever a
                ' condition is incomplete.
                thread.ReportProgress(-3, curIC.name & " is missing some daytypes; resolving.")
                bSavePostImport = True
                For Each usedDayType In dayTypeCol
                    curIC.SetDayType(usedDayType, True)
                Next
            End If
            ' Every condition is visited and may be amended; a zone with no conditions returns
            ' Nothing.
            returnIC = curIC
            i += 1
        Loop

        Return returnIC

    End Function
    ''' <summary>
    ''' Runs every check even after a failure, so all problems are reported in one pass, and returns
    ''' False if any check failed. With a worker each problem is sent as progress -2. Without one it
    ''' is written to Project.LastError.strMessage, where each later message replaces the earlier
    ''' one, so only the last problem remains.
    ''' </summary>
    Public Overloads Function isSourceTBDOkay(ByVal tbdBuilding As TBD.Building,
                                    Optional thethread As BackgroundWorker = Nothing) As Boolean

        'Check that the information in the building, zone group, building element and zone levels of the TBD have the required data, etc
        Dim myBuildingElement As TBD.buildingElement
        Dim i As Integer
        Dim i2 As Integer
        Dim zonegroupName As String
        Dim zonegroupName2 As String

        ' Each Miss flag starts True. The element and zone-group flags are cleared once their loop
        ' sees at least one item; the zone flag is cleared only by a zone that ZoneOKToImport
        ' accepts.
        Dim bElementMiss As Boolean = True
        Dim zoneGroupMiss As Boolean = True
        Dim zoneMiss As Boolean = True
        Dim Weather As String
        Dim result As Boolean = True

        i = 0
        Do Until tbdBuilding.GetBuildingElement(i) Is Nothing
            myBuildingElement = tbdBuilding.GetBuildingElement(i)
            ' Trim runs before Left, so leading spaces do not hide a bracket; an empty or blank
            ' name yields an empty string and passes.
            If Left(Trim(myBuildingElement.name), 1) = "(" OrElse Left(Trim(myBuildingElement.name), 1) = ")" Then
                'Brackets will confuse the PCDB interaction
                Dim msg As String = String.Format("Building element name ""{0}"" cannot begin with a bracket." & vbCrLf &
                        "Change the building element name before loading the TBD again.", myBuildingElement.name)
                If Not thethread Is Nothing Then
                    thethread.ReportProgress(-2, msg)
                Else
                    Project.LastError.strMessage = msg
                End If
                result = False
            End If
            ' Only elements whose ghost value is 0 must carry a construction; an exception from
            ' GetConstruction is treated the same as a missing construction.
            If myBuildingElement.ghost = 0 Then
                Try
                    If myBuildingElement.GetConstruction Is Nothing Then
                        Dim msg As String = String.Format("Assign a construction to the {0} building element.", myBuildingElement.name)
                        If Not thethread Is Nothing Then
                            thethread.ReportProgress(-2, msg)
                        Else
                            Project.LastError.strMessage = msg
                        End If
                        result = False
                    End If
                Catch ex As Exception
                    Dim msg As String = String.Format("Assign a construction to the {0} building element.", myBuildingElement.name)
                    If Not thethread Is Nothing Then
                        thethread.ReportProgress(-2, msg)
                    Else
                        Project.LastError.strMessage = msg
                    End If
                    result = False
                End Try
            End If
            i += 1
            bElementMiss = False
        Loop

        i = 0
        Do Until tbdBuilding.GetZoneGroup(i) Is Nothing
            zonegroupName = tbdBuilding.GetZoneGroup(i).name
            ' Each group is compared only with later groups, so each duplicate pair is reported
            ' once; a name used three times yields three messages (pairs 1-2, 1-3 and 2-3).
            i2 = i + 1
            Do Until tbdBuilding.GetZoneGroup(i2) Is Nothing
                zonegroupName2 = tbdBuilding.GetZoneGroup(i2).name
                If zonegroupName = zonegroupName2 Then
                    Dim msg As String = "Zone Group names must be unique. Duplicate zone group name " + zonegroupName
                    If Not thethread Is Nothing Then
                        thethread.ReportProgress(-2, msg)
                    Else
                        Project.LastError.strMessage = msg
                    End If
                    result = False
                End If
                i2 += 1
            Loop
            i += 1
            zoneGroupMiss = False
        Loop

        i = 0
        'Check at least one zone is OK
        Do Until tbdBuilding.GetZone(i) Is Nothing
            ' Stops at the first zone that ZoneOKToImport accepts; zones that fail are not
            ' reported one by one.
            If ZoneOKToImport(tbdBuilding.GetZone(i)) Then
                zoneMiss = False
                Exit Do
            End If
            i += 1
        Loop

        If bElementMiss Then
            Dim msg As String = "Model must have at least one Building Element."
            If Not thethread Is Nothing Then
                thethread.ReportProgress(-2, msg)
            Else
                Project.LastError.strMessage = msg
            End If
            result = False
        End If
        If zoneGroupMiss Then
            Dim msg As String = "Model must have at least one Zone Group."
            If Not thethread Is Nothing Then
                thethread.ReportProgress(-2, msg)
            Else
                Project.LastError.strMessage = msg
            End If
            result = False
        End If
        If zoneMiss Then
            Dim msg As String = "Model must have at least one Zone."
            If Not thethread Is Nothing Then
                thethread.ReportProgress(-2, msg)
            Else
                Project.LastError.strMessage = msg
            End If
            result = False
        End If

        'check for missing weatherfile information
        WeatherFile = UKBRData2021.WeatherFile.Unknown
        ' WeatherFile is reset to Unknown first, so a model with no weather year leaves it Unknown
        ' rather than keeping a value from an earlier check.
        If tbdBuilding.GetWeatherYear() Is Nothing = False Then
            Weather = tbdBuilding.GetWeatherYear.name
            WeatherFile = WeatherFileHelperMethods.StringToWeatherFile(Weather)
            ' A conversion result of Unknown is rejected as an unrecognised weather file.
            If WeatherFile = UKBRData2021.WeatherFile.Unknown Then
                Dim msg As String = "Unknown weather file for Part L calculations"
                If Not thethread Is Nothing Then
                    thethread.ReportProgress(-2, msg)
                Else
                    Project.LastError.strMessage = msg
                End If
                result = False
            End If
        Else
            Dim msg As String = "No weather file for Part L calculations"
            If Not thethread Is Nothing Then
                thethread.ReportProgress(-2, msg)
            Else
                Project.LastError.strMessage = msg
            End If
            result = False
        End If

        Return result

    End Function

    ''' <summary> Creates the actual building TBD in the run directory from a source set and prepares it for simulation. </summary>
    Public Function GenerateActual(data As Object, Optional bgw As BackgroundWorker = Nothing, Optional runData As Object = Nothing) As Boolean
        ' bSuccess is never set to False, because failures leave through Return False; reaching
        ' the end returns True unless cancellation is pending.
        Dim bSuccess As Boolean = True
        Dim strProgress As String = ""
        ' errorCode is updated before each stage, so the catch reports the code of the stage that
        ' threw; for example, a missing run directory reports 2055.
        Dim errorCode As String = CStr(0)
        Dim tbdDoc As TBD.TBDDocument = Nothing
        ' A private worker with progress reporting is created when none is passed, so the later
        ' bgw calls, including the one in the catch, never meet Nothing.
        If bgw Is Nothing Then bgw = New BackgroundWorker With {.WorkerReportsProgress = True}
        Try
            Dim mySourceSet As SourceSet
            Dim actualTBDPath As String

            strProgress = "Opening TBD File"
            If bgw IsNot Nothing Then
                bgw.ReportProgress(1, strProgress)
            End If
            If bgw.CancellationPending Then Return False
            errorCode = CStr(2001)
            Dim tbdBuilding As TBD.Building
            Dim currentRun As Run = Project.CurrentRun
            ' runData overrides Project.CurrentRun only when its runtime type is exactly Run.
            If runData IsNot Nothing AndAlso runData.GetType() Is GetType(Run) Then
                currentRun = CType(runData, Run)
            End If
            ' data must be exactly a SourceSet; any other object skips all generation, yet the
            ' function still sends the completion report and returns True.
            If data.GetType() Is GetType(SourceSet) Then
                mySourceSet = CType(data, SourceSet)
                'Remove any existing building sets for this source set
                For i As Integer = currentRun.ActualFileSet.BuildingSet.Count - 1 To 0 Step -1
                    Dim bFound As Boolean = False
                    Dim myBuildingSet As BuildingSet = currentRun.ActualFileSet.BuildingSet(i)
                    For Each ss As SourceSet In SourceSets
                        If myBuildingSet.SourceSet Is mySourceSet Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    If bFound Then
                        currentRun.ActualFileSet.BuildingSet.Remove(myBuildingSet)
                    End If
                Next
                If mySourceSet IsNot Nothing Then
                    errorCode = CStr(2002)
                    ' A non-empty PCMSourceTBD path is used in preference to SourceTBD and must be
                    ' openable first. Example: Office.TBD becomes Office_actual.tbd, since Replace
                    ' here ignores case and changes every occurrence; only the file name is kept
                    ' and joined to the run directory.
                    If mySourceSet.PCMSourceTBD.FilePath = "" Then
                        actualTBDPath = Replace(mySourceSet.SourceTBD.FilePath, ".tbd", "_actual.tbd", 1, -1, CompareMethod.Text)
                    Else
                        If Not EDSL.Controls.FileAccess.TryOpenFile(mySourceSet.PCMSourceTBD.FilePath) Then Return False
                        actualTBDPath = Replace(mySourceSet.PCMSourceTBD.FilePath, ".tbd", "_actual.tbd", 1, -1, CompareMethod.Text)
                    End If
                    Dim pathParts() As String = actualTBDPath.Split(IO.Path.DirectorySeparatorChar)
                    Dim fileName As String = pathParts(pathParts.Length - 1)
                    actualTBDPath = currentRun.RunDirectory & IO.Path.DirectorySeparatorChar & fileName
                    ' The run directory is not created here; if it is missing, an exception sends
                    ' control to the catch with code 2055, and the function returns False.
                    If Not My.Computer.FileSystem.DirectoryExists(currentRun.RunDirectory) Then
                        errorCode = CStr(2055)
                        Throw New Exception()
                    End If
                    errorCode = CStr(2003)
                    If mySourceSet.PCMSourceTBD.FilePath = "" Then
                        ' Overwrites any actual file left from an earlier generation, and the copy
                        ' is retried through RetryAction.
                        EDSL.Controls.Retry.RetryAction(Sub() File.Copy(mySourceSet.SourceTBD.FilePath, actualTBDPath, True), 10, 250)
                    Else
                        EDSL.Controls.Retry.RetryAction(Sub() File.Copy(mySourceSet.PCMSourceTBD.FilePath, actualTBDPath, True), 10, 250)
                    End If
                    ' The building set is registered in the run before the copy is opened, so it
                    ' stays registered if a later stage fails or is cancelled.
                    Dim newBuildingSet As New BuildingSet()
                    newBuildingSet.SourceSet = mySourceSet
                    newBuildingSet.TBDFile = New FileDetails(actualTBDPath)
                    currentRun.ActualFileSet.BuildingSet.Add(newBuildingSet)
                    If bgw.CancellationPending Then Return False
                    If Not EDSL.Controls.FileAccess.TryOpenFile(actualTBDPath) Then Return False
                    errorCode = CStr(2004)
                    tbdDoc = Nothing
                    EDSL.Controls.Retry.RetryAction(Sub() tbdDoc = New TBD.TBDDocument(), 5, 100)
                    ' When open returns 0, generation ends with False, and the Finally block still
                    ' releases the COM document.
                    If tbdDoc.open(actualTBDPath) = 0 Then Return False
                    If bgw.CancellationPending Then Return False
                    tbdBuilding = tbdDoc.Building
                    ' Existing design days are cleared here, and the NCM heating design day is
                    ' created later in the sequence.
                    tbdBuilding.ClearDesignDays()
                    Dim windSourcePath As String, windTargetPath As String
                    ' The wind pressure coefficient file name is resolved against the folder of
                    ' SourceTBD (its FilePath with FileName removed), even when the PCM TBD was
                    ' the one copied. It is copied beside the actual TBD only if it exists there.
                    If tbdBuilding.GetGeneralDetails().windPressureCoeffFile <> "" Then
                        windSourcePath = Replace(mySourceSet.SourceTBD.FilePath, mySourceSet.SourceTBD.FileName, "", 1, -1, CompareMethod.Text) & tbdBuilding.GetGeneralDetails().windPressureCoeffFile
                        If File.Exists(windSourcePath) Then
                            windTargetPath = currentRun.RunDirectory & IO.Path.DirectorySeparatorChar & tbdBuilding.GetGeneralDetails().windPressureCoeffFile
                            File.Copy(windSourcePath, windTargetPath, True)
                        End If
                    End If
                    ' The setting is read from Project.Building, not from this instance.
                    If Project.Building.ModelNatVentVia5ACH Then
                        strProgress = "Unassigning Aperture Controls"
                        bgw.ReportProgress(2, strProgress)
                        TBDHelpers.UnassignAllApertures(tbdBuilding)
                    End If
                    errorCode = CStr(2005)
                    strProgress = "Setting Internal Conditions by System Type"
                    Dim progressCol As Collection
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(2, strProgress)
                        ' Progress -1 carries a Collection of a label and a number instead of a
                        ' plain percentage; later stages use the same pattern.
                        progressCol = New Collection()
                        progressCol.Add("Setting internal conditions")
                        progressCol.Add(21)
                        bgw.ReportProgress(-1, progressCol)
                    End If
                    If bgw.CancellationPending Then Return False
                    errorCode = CStr(2054)
                    ' The stages from here run in a fixed order on the same open tbdBuilding, with
                    ' cancellation checked between them; a cancel returns False before save is
                    ' called.
                    ICRemoveUnused(tbdBuilding, bgw)
                    If bgw.CancellationPending Then Return False
                    errorCode = CStr(2056)
                    ' Rooflight U-values are adjusted only when Country is England or Wales; any
                    ' other country skips this stage.
                    Select Case Country
                        Case CountryType.England, CountryType.Wales
                            AdjustRooflightUValues(tbdBuilding, mySourceSet, bgw)
                    End Select
                    If bgw.CancellationPending Then Return False
                    errorCode = CStr(2009)
                    ICBySystemType(tbdBuilding, mySourceSet, bgw)
                    If bgw.CancellationPending Then Return False
                    errorCode = CStr(2011)
                    strProgress = "Setting Internal Conditions by Daylight Strategy"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(3, strProgress)
                    End If
                    ' The split is carried out by Project.Building rather than this instance, with
                    ' ActualLighting's comparer passed as the delegate.
                    Project.Building.ICByDaylightStrategy(tbdBuilding, mySourceSet, AddressOf ActualLighting.ActualDaylightStrategyComparerForICSplitting)
                    If bgw.CancellationPending Then Return False
                    strProgress = "Setting Daylight Factors"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(4, strProgress)
                        Dim dfCol As New Collection()
                        dfCol.Add("Setting daylight factors")
                        dfCol.Add(22)
                        bgw.ReportProgress(-1, dfCol)
                    End If
                    errorCode = CStr(2015)
                    SetDFTBDValues(tbdBuilding, BuildFileType.Design, mySourceSet, bgw)
                    If bgw.CancellationPending Then Return False
                    strProgress = "Adjusting Lighting Gain"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(6, strProgress)
                    End If
                    errorCode = CStr(2018)
                    ICAdjustLightingGain(tbdBuilding, BuildFileType.Design, mySourceSet, bgw)
                    If bgw.CancellationPending Then Return False
                    strProgress = "Adjusting Design Internal Conditions"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(8, strProgress)
                        Dim icCol As New Collection()
                        icCol.Add("Adjusting internal conditions")
                        icCol.Add(24)
                        bgw.ReportProgress(-1, icCol)
                    End If
                    errorCode = CStr(2021)
                    AdjustICDesign(tbdBuilding, mySourceSet)
                    If bgw.CancellationPending Then Return False
                    strProgress = "Calculating Building Alpha"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(10, strProgress)
                        Dim alphaCol As New Collection()
                        alphaCol.Add("Calculating building alpha")
                        alphaCol.Add(23)
                        bgw.ReportProgress(-1, alphaCol)
                    End If
                    errorCode = CStr(2022)
                    CalcBuildingAlpha(tbdBuilding, BuildFileType.Design, mySourceSet)
                    If bgw.CancellationPending Then Return False
                    strProgress = "Performing External Zone Check"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(12, strProgress)
                    End If
                    If bgw.CancellationPending Then Return False
                    strProgress = "Creating NCM Design Day"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(14, strProgress)
                        Dim designDayCol As New Collection()
                        designDayCol.Add("Creating NCM design day")
                        designDayCol.Add(15)
                        bgw.ReportProgress(-1, designDayCol)
                    End If
                    errorCode = CStr(2023)
                    CreateNCMHeatingDesignDay(tbdBuilding)
                    If bgw.CancellationPending Then Return False
                    errorCode = CStr(2057)
                    AdditionalBridging(tbdBuilding, 15)
                    If bgw.CancellationPending Then Return False
                    ' save writes the changes of all stages in one step; the document is then
                    ' released and set to Nothing so the Finally block does not release it a
                    ' second time.
                    tbdDoc.save()
                    EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc)
                    tbdDoc = Nothing
                End If
            End If
        Catch ex As Exception
            ' The exception is kept for LastException, and only the code string goes to the
            ' worker, as progress -10.
            lastExceptionField = ex
            bgw.ReportProgress(-10, errorCode)
            Return False
        Finally
            ' Covers every early Return and the catch path, so the COM document is released
            ' whichever way the Try is left.
            If tbdDoc IsNot Nothing Then
                EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc)
                tbdDoc = Nothing
            End If
        End Try
        ' Reached only when no Return ran inside the Try, so early exits skip the Completed
        ' report.
        If bgw IsNot Nothing Then
            bgw.ReportProgress(15, strProgress)
            Dim completedCol As New Collection()
            completedCol.Add("Completed")
            completedCol.Add(7)
            bgw.ReportProgress(-1, completedCol)
        End If
        ' A cancel requested during the last stages still turns a finished generation into False.
        If bgw.CancellationPending Then
            Return False
        End If
        Return bSuccess
    End Function

    Public Function GenerateNotional(data As Object, Optional bgw As BackgroundWorker = Nothing, Optional handle As Integer = 0, Optional _t3dDoc As TAS3D.T3DDocument = Nothing, Optional _runData As Object = Nothing, Optional isEcobim As Boolean = False) As Boolean
        ' All notional work is handed to NotionalGenerationObj, which receives data, the worker,
        ' Project, handle, the 3D document and the run data; isEcobim is passed only to Run, whose
        ' result is returned unchanged.
        Dim notionalGen As New NotionalGenerationObj(data, bgw, Project, handle, _t3dDoc, _runData)
        Return notionalGen.Run(isEcobim)
    End Function
#End Region

End Class
