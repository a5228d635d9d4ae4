' Imports a TBD building model into the matching source set and checks that model before import.
' LoadSourceData updates matches and adds new items in a fixed order: building elements, then
' zones, then zone groups. Matches are found by GUID, or by name for zone groups. Items the TBD no
' longer supplies keep their bRemove flag and are pruned by CheckBEbRemove, CheckZonebRemove and
' CheckZGbRemove. Zones must be loaded before groups, because groups are filled from a GUID
' dictionary of the set's surviving zones. ZoneOKToImport is the zone filter shared by the import
' and by isSourceTBDOkay. Problems go to the BackgroundWorker as negative progress codes (-2 for
' failures, -3 for notices) or, without a worker, to Project.LastError.
Option Explicit On
Imports CYDAFEN.Tools
Imports System.IO
Imports Karvonite40.Utils
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Linq

Partial Public Class Building
    Implements TPDx.IXmlSerialise

    '''<summary>
    ''' Populates the Source Set with Building Element data from the TBD
    ''' </summary>
    ''' <param name="tbdBuilding"> TBD building</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function LoadSourceData(tbdDoc As TBD.TBDDocument, tbdBuilding As TBD.Building, sourceFile As String, bUpdateSS As Boolean, Optional thread As BackgroundWorker = Nothing) As Boolean
        Dim currentZone As Zone = Nothing
        Dim currentZoneGroup As ZoneGroup = Nothing
        Dim currentBuildingElement As BuildingElement = Nothing
        Dim x As Integer
        Dim y As Integer
        Dim tbdElement As TBD.buildingElement
        Dim tbdZone As TBD.zone
        Dim tbdZoneGroup As TBD.ZoneGroup
        Dim newSourceSet As SourceSet
        Dim strImportMsg As String
        ' bUpdateSS only chooses the verb in the progress text; it changes nothing else in this
        ' method.
        If bUpdateSS Then
            strImportMsg = "Updating"
        Else
            strImportMsg = "Importing"
        End If
        ' The set for this file is stamped with the building GUID. SetbRemoveTrue is called before
        ' the element loop, which clears bRemove on each element it matches or creates, so
        ' CheckBEbRemove later sees only the unmatched ones still flagged.
        newSourceSet = FindSourceSet(sourceFile, tbdDoc)
        newSourceSet.GUID = tbdBuilding.GUID
        SetbRemoveTrue(newSourceSet)

        'Import Building Elements
        If thread IsNot Nothing Then thread.ReportProgress(3, strImportMsg & " Building Element Data...")
        x = 0
        ' Elements are enumerated by index until GetBuildingElement returns Nothing. Ghost
        ' elements (ghost <> 0) are skipped entirely, so their bRemove flag is not cleared here.
        Do While tbdBuilding.GetBuildingElement(x) IsNot Nothing
            tbdElement = tbdBuilding.GetBuildingElement(x)
            If tbdElement.ghost = 0 Then
                'update if not new
                currentBuildingElement = Nothing
                ' A GUID match keeps the element's existing BEType; only the name, the area and
                ' bRemove are refreshed, so a type chosen earlier survives a re-import.
                currentBuildingElement = newSourceSet.BEByGUID(tbdElement.GUID)
                If currentBuildingElement IsNot Nothing Then
                    'use existing
                    With currentBuildingElement
                        .Name = tbdElement.name
                        .Area = CalcBESurfaceArea(tbdElement)
                        .bRemove = False
                    End With
                Else
                    'New Building Element
                    currentBuildingElement = New BuildingElement With {
                        .GUID = tbdElement.GUID,
                        .Name = tbdElement.name
                    }
                    ' The type is guessed from the name, lowercased with spaces removed. Select
                    ' Case True takes the first Case that holds, so the order of the Cases is the
                    ' priority. For example, "Roof Window" becomes "roofwindow", hits the "win"
                    ' Case before any roof Case, and its inner "roof" test gives RoofWindows.
                    Dim elName = currentBuildingElement.Name.ToLower.Replace(" ", "")
                    Dim BEType As BuildingElementType
                    BEType = BuildingElementType.Unassigned
                    ' A name containing "/" is only ever classed as an internal wall or internal
                    ' floor. If it mentions neither, it stays Unassigned, because no later Case is
                    ' tried.
                    Select Case True
                        Case elName.Contains("/")
                            Select Case True
                                Case elName.Contains("wall")
                                    BEType = BuildingElementType.InternalWalls
                                Case elName.Contains("floor")
                                    BEType = BuildingElementType.InternalFloors
                            End Select
                        ' Inside the glazing branch, "int" is tested before "roof" and "disp".
                        ' Glazing that matches none of them falls back to plain Windows.
                        Case elName.Contains("win") Or elName.Contains("glaz")
                            Select Case True
                                Case elName.Contains("int")
                                    BEType = BuildingElementType.InternalWindows
                                Case elName.Contains("roof")
                                    BEType = BuildingElementType.RoofWindows
                                Case elName.Contains("disp")
                                    BEType = BuildingElementType.DisplayWindows
                                Case Else
                                    BEType = BuildingElementType.Windows
                            End Select
                        Case elName.Contains("door")
                            Select Case True
                                Case elName.Contains("veh")
                                    BEType = BuildingElementType.VehicleAccessDoors
                                Case elName.Contains("ent")
                                    BEType = BuildingElementType.HighUsageEntranceDoors
                                Case Else
                                    BEType = BuildingElementType.PedestrianDoors
                            End Select
                        ' Walls mentioning none of "ext", "int" or "curt" stay Unassigned. "ext"
                        ' wins when a name contains more than one of them.
                        Case elName.Contains("wall")
                            Select Case True
                                Case elName.Contains("ext")
                                    BEType = BuildingElementType.ExternalWalls
                                Case elName.Contains("int")
                                    BEType = BuildingElementType.InternalWalls
                                Case elName.Contains("curt")
                                    BEType = BuildingElementType.CurtainWalling
                            End Select
                        Case elName.Contains("ground") Or elName.Contains("upperfloor") Or elName.Contains("exposedfloor")
                            BEType = BuildingElementType.ExposedAndGroundFloors
                        ' This Case must stay above the plain roof Case. Otherwise "rooflight"
                        ' would be caught by "roof" and classed as Roof.
                        Case elName.Contains("light") And elName.Contains("roof")
                            BEType = BuildingElementType.Rooflights
                        Case elName.Contains("roof") Or elName.Contains("ceiling")
                            BEType = BuildingElementType.Roof
                    End Select
                    ' Only a detected type is announced, as a -3 notice; unassigned elements are
                    ' added silently.
                    If BEType <> BuildingElementType.Unassigned Then
                        If thread IsNot Nothing Then thread.ReportProgress(-3, currentBuildingElement.Name & " element type detected.")
                    End If
                    currentBuildingElement.BEType = BEType

                    ' New elements start with bRemove False, so the pruning in CheckBEbRemove
                    ' keeps them.
                    currentBuildingElement.bRemove = False
                    currentBuildingElement.Area = CalcBESurfaceArea(tbdElement)
                    newSourceSet.BuildingElements.Add(currentBuildingElement)
                    'eof New Building Element
                End If
            End If
            x += 1
        Loop
        'Fins have to remain on the TBD or SAP library items won't work. Remove any frames we have that match the fins.
        For Each be In newSourceSet.BuildingElements
            ' Only the "-horiz-fin" and "-vert-fin" suffixes are handled; other "-fin" names are
            ' left alone. For "W1-horiz-fin" the base is "W1". The fin itself is flagged, then the
            ' first other element starting with "W1" and ending in "-frame", such as "W1-frame",
            ' is flagged. Exit For stops the scan after that one frame.
            If be.Name.EndsWith("-fin") Then
                Dim finName As String
                If be.Name.EndsWith("-horiz-fin") Then
                    finName = be.Name.Replace("-horiz-fin", "")
                ElseIf be.Name.EndsWith("-vert-fin") Then
                    finName = be.Name.Replace("-vert-fin", "")
                Else
                    Continue For
                End If
                be.bRemove = True
                For Each be2 In newSourceSet.BuildingElements
                    If be2.Name.StartsWith(finName) AndAlso be2 IsNot be Then
                        If be2.Name.EndsWith("-frame") Then
                            be2.bRemove = True
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        ' Deletion happens here, after both the TBD pass and the fin/frame pass have settled the
        ' flags.
        CheckBEbRemove(newSourceSet)

        'Flag all Zones for deletion  (bRemove = True)
        For Each ss As SourceSet In SourceSets
            For Each z As Zone In ss.Zones
                z.bRemove = True
            Next
        Next
        'Import Zones
        If thread IsNot Nothing Then thread.ReportProgress(4, strImportMsg & " Zone Data...")
        x = 0
        Try
            ' The Try covers the whole zone loop. Any exception reports the failing zone index and
            ' returns False, even though the element changes above are already applied.
            Do While tbdBuilding.GetZone(x) IsNot Nothing
                tbdZone = tbdBuilding.GetZone(x)
                ' For a rejected zone, the notice follows ZoneOKToImport's checks. A non-output
                ' zone is reported as external when facadeLength is -1, and as not output
                ' otherwise. An output zone is reported as missing an internal condition, or as
                ' having one whose activity is not used.
                If ZoneOKToImport(tbdZone) = False Then
                    'log a message on why it's not OK
                    If tbdZone.output <> True Then
                        If tbdZone.facadeLength = -1 Then
                            If thread IsNot Nothing Then thread.ReportProgress(-3, "External zone " & tbdZone.name & " is not output.")
                        Else
                            If thread IsNot Nothing Then thread.ReportProgress(-3, tbdZone.name & " is not output.")
                        End If
                    Else
                        ' And evaluates all three operands; the facadeLength and coefficient tests
                        ' keep external and PCM zones out of the "no internal condition" notice.
                        If tbdZone.GetIC(0) Is Nothing And tbdZone.facadeLength <> -1 And tbdZone.fixedConvectionCoefficient <> -4.0 Then
                            If thread IsNot Nothing Then thread.ReportProgress(-3, tbdZone.name & " has no internal condition.")
                        Else
                            If thread IsNot Nothing Then thread.ReportProgress(-3, tbdZone.name & " has an internal condition which is not used for PartL2/EPC.")
                        End If
                    End If
                    ' Every PCM zone (coefficient -4) is rejected by ZoneOKToImport, so reaching
                    ' here with one aborts the whole import with False, whether or not it is
                    ' output.
                    If tbdZone.fixedConvectionCoefficient = -4 Then
                        If thread IsNot Nothing Then thread.ReportProgress(-2, "Found PCM zone in source TBD """ & tbdZone.name & """.")
                        LoadSourceData = False
                        Exit Function
                    End If
                    x += 1
                    Continue Do
                End If

                'Is this zone already in the list?  If so reuse it
                currentZone = Nothing
                ' A GUID match goes through UpdateSourceSetZone and a new zone through
                ' NewSourceSetZone. CalcSolarVars runs for both.
                currentZone = newSourceSet.ZoneByGUID(tbdZone.GUID)
                If currentZone IsNot Nothing Then
                    UpdateSourceSetZone(newSourceSet, currentZone, tbdZone, tbdBuilding, thread)
                Else
                    currentZone = NewSourceSetZone(newSourceSet, tbdZone, tbdBuilding, thread)
                End If
                CalcSolarVars(currentZone, tbdZone)
                x += 1
            Loop

        Catch ex As Exception
            If thread IsNot Nothing Then thread.ReportProgress(-2, "Failed on zone " & x.ToString)
            Return False
        End Try

        'remove deleted zones
        CheckZonebRemove(newSourceSet)
        'Create zone groups
        If thread IsNot Nothing Then thread.ReportProgress(5, strImportMsg & " Zonegroup Data...")
        With newSourceSet
            ' The lookup holds the set's zones after pruning, keyed by GUID. Duplicate zone GUIDs
            ' would make ToDictionary throw here, outside the Try.
            Dim allZones = .Zones.ToDictionary(Function(z) z.GUID)
            ' NumberOutputGroups is recounted from zero. It counts each type-2 group with at least
            ' one zone, whether matched or created.
            .NumberOutputGroups = 0
            x = 0
            Do While tbdBuilding.GetZoneGroup(x) IsNot Nothing
                tbdZoneGroup = tbdBuilding.GetZoneGroup(x)
                currentZoneGroup = Nothing
                ' Groups are matched by name, which is why isSourceTBDOkay rejects duplicate group
                ' names.
                currentZoneGroup = newSourceSet.ZoneGroupByName(tbdZoneGroup.name)
                If currentZoneGroup IsNot Nothing Then
                    ' A TBD group with no zones is neither refreshed nor created, so an existing
                    ' match keeps whatever bRemove it already has.
                    If tbdZoneGroup.GetZone(0) IsNot Nothing Then
                        currentZoneGroup.bRemove = False
                        'update existing zone group
                        currentZoneGroup.ZoneGroupType = tbdZoneGroup.type
                        If currentZoneGroup.ZoneGroupType = 2 Then newSourceSet.NumberOutputGroups += 1
                        ' An existing group's membership is rebuilt from scratch. The ContainsKey
                        ' guard silently drops members that were not imported.
                        currentZoneGroup.Zones.Clear()
                        y = 0
                        Do While tbdZoneGroup.GetZone(y) IsNot Nothing
                            If allZones.ContainsKey(tbdZoneGroup.GetZone(y).GUID) Then
                                currentZone = allZones.Item((tbdZoneGroup.GetZone(y).GUID))
                                If currentZone IsNot Nothing Then
                                    currentZoneGroup.Zones.Add(currentZone)
                                End If
                            End If
                            y += 1
                        Loop
                    End If
                Else
                    'create new zone group
                    If tbdZoneGroup.GetZone(0) IsNot Nothing Then
                        currentZoneGroup = New ZoneGroup With {
                            .Name = tbdZoneGroup.name,
                            .ZoneGroupType = tbdZoneGroup.type
                        }
                        If currentZoneGroup.ZoneGroupType = 2 Then newSourceSet.NumberOutputGroups += 1
                        .ZoneGroups.Add(currentZoneGroup)
                        y = 0
                        Do While tbdZoneGroup.GetZone(y) IsNot Nothing
                            tbdZone = tbdZoneGroup.GetZone(y)
                            ' This branch filters with ZoneOKToImport and then indexes allZones
                            ' without a ContainsKey guard. Every zone passing that filter must
                            ' therefore already be in the set, or Item throws.
                            If ZoneOKToImport(tbdZone) = False Then
                                y += 1
                                Continue Do
                            End If
                            currentZone = allZones.Item(tbdZone.GUID)
                            If currentZone IsNot Nothing Then
                                currentZoneGroup.Zones.Add(currentZone)
                            End If
                            y += 1
                        Loop
                    End If
                End If
                x += 1
            Loop
            ' Check output zones have been assigned to an output zonegroup
            If .NumberOutputGroups > 0 Then
                x = 0
                Do While tbdDoc.Building.GetZone(x) IsNot Nothing
                    tbdZone = tbdDoc.Building.GetZone(x)
                    'Exclude zones that are not output
                    If tbdZone.output <> True Then
                        x += 1
                        Continue Do
                    End If

                    Dim bHasOutputZoneGroup As Boolean
                    bHasOutputZoneGroup = False
                    For y = 0 To tbdZone.GetZoneGroupCount - 1
                        tbdZoneGroup = tbdZone.GetZoneGroup(y)
                        If tbdZoneGroup IsNot Nothing AndAlso tbdZoneGroup.type = 2 Then
                            bHasOutputZoneGroup = True
                            Exit For
                        End If
                    Next
                    If bHasOutputZoneGroup = False Then
                        If thread IsNot Nothing Then
                            thread.ReportProgress(-2, tbdZone.name & " is output but is not a member of an output group. Cannot proceed.")
                        Else
                            ' With no worker, the message goes to Project.LastError instead of a
                            ' progress report.
                            Project.LastError.strMessage = tbdZone.name & " is output but is not a member of an output group. Cannot proceed."
                        End If
                        LoadSourceData = False
                        Exit Function
                    End If
                    x += 1
                Loop

            End If
            ' remove references to deleted zonegroups
            CheckZGbRemove(newSourceSet)
        End With
        'Calculate DF
        If thread IsNot Nothing Then thread.ReportProgress(6, "Calculating Daylight Factors...")
        ' Daylight factors are calculated for the Design build type, using the set's final zones.
        CalcDF(tbdBuilding, BuildFileType.Design, newSourceSet)
        If thread IsNot Nothing Then thread.ReportProgress(7, "Verifying Data...")

        ' When the notional and source T3D paths are identical, both flags are cleared.
        ' GetExternalZoneFlag, called next, sets them again for each external zone it finds.
        If newSourceSet.HasExternalZones AndAlso newSourceSet.NotionalT3D.FilePath = newSourceSet.SourceT3D.FilePath Then
            newSourceSet.ReExport = False
            newSourceSet.HasExternalZones = False
        End If

        ' GetExternalZoneFlag returns True on every path, so GetShadingInfo always runs and the
        ' result is True either way.
        If Not GetExternalZoneFlag(tbdBuilding, tbdDoc, newSourceSet) Then
            LoadSourceData = True
        Else
            GetShadingInfo(tbdBuilding, newSourceSet)
            LoadSourceData = True
        End If
    End Function

    ''' <summary>
    ''' A zone is accepted only if it is output, has a first internal condition whose gain activity
    ''' is found in ActivityLookupv4_1d and is not marked isNotinNCM, and is not a PCM zone. The IC
    ''' test must come before GetInternalGain is called on it.
    ''' </summary>
    Private Function ZoneOKToImport(tbdZone As TBD.zone) As Boolean
        If tbdZone.output <> True Then Return False


        Dim currentInternalCondition As TBD.InternalCondition
        currentInternalCondition = tbdZone.GetIC(0)
        If currentInternalCondition Is Nothing Then Return False
        Dim currentInternalGainsActivity As HelperClasses.ActivityData

        currentInternalGainsActivity = Project.ActivityLookupv4_1d(currentInternalCondition.GetInternalGain.activityID)

        If currentInternalGainsActivity Is Nothing OrElse currentInternalGainsActivity.isNotinNCM = True Then Return False

        'pcm zone
        If tbdZone.fixedConvectionCoefficient = -4 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Sorts the shade days ascending, then takes the step as the gap between the first entry that
    ''' is not -1 and the next entry. For days 1, 8, 15 and so on, the step is 7. The -1 entries
    ''' sort to the front.
    ''' </summary>
    Public Sub GetShadingInfo(tbdBuilding As TBD.Building, mySourceSet As SourceSet)
        'Set the shading factor step size, must be consistent across all days
        'and for all solar averaging calculations

        Dim noDaysSF As Object
        Dim i As Integer
        Dim j As Integer
        Dim tempt As Long

        'Retrieve the shade day data
        noDaysSF = tbdBuilding.GetShadeDays

        'Need day of the year and the shadeFactor
        'Order the array

        For i = 1 To 365
            ' Bubble sort over indices 1 to 365 of the late-bound array. The inner bound 365 - i
            ' keeps j + 1 within 365.
            For j = 1 To 365 - i
                If noDaysSF(j + 1) < noDaysSF(j) Then
                    'swap them around
                    tempt = noDaysSF(j)
                    noDaysSF(j) = noDaysSF(j + 1)
                    noDaysSF(j + 1) = tempt
                End If
            Next j
        Next i

        'Look at the array values and find the gap between the shadeDayFactors
        For i = 1 To 365
            'Assume that if no shading was defined then every day is specified
            If Not noDaysSF(i) = -1 Then
                'check this is not the last shaded day
                If (i + 1) < 366 Then
                    ' Only the first valid pair is used, which assumes evenly spaced shade days.
                    mySourceSet.ShadowStepSize = noDaysSF(i + 1) - noDaysSF(i)
                    Exit For
                End If
            End If
        Next i

        'if the last shade value is the last day of the year
        If i = 366 Then mySourceSet.ShadowStepSize = 0

    End Sub

    ''' <summary>
    ''' For each TBD zone with a non-empty GUID found in the set, IsExternal is set from
    ''' facadeLength = -1. Any external zone sets HasExternalZones and ReExport on the set. Neither
    ''' flag is ever cleared here.
    ''' </summary>
    Public Function GetExternalZoneFlag(tbdBuilding As TBD.Building, tbdDoc As TBD.TBDDocument, mySourceSet As SourceSet) As Boolean
        'mySourceSet - corresponds to the tbd file selected by the user
        Dim i As Integer

        GetExternalZoneFlag = True
        i = 0
        Do While tbdBuilding.GetZone(i) IsNot Nothing
            Dim tbdZone As TBD.zone
            tbdZone = tbdBuilding.GetZone(i)

            'Check that the GUID of the imported zone match the GUID of an existing zone
            If Not tbdZone.GUID = "" Then
                If Not mySourceSet.ZoneByGUID(tbdZone.GUID) Is Nothing Then
                    'Get the zone from the sourceset with a matching guid
                    Dim currentZone As Zone
                    currentZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                    'If there is an associated zone then
                    If currentZone IsNot Nothing Then
                        'if it is an external zone
                        If tbdZone.facadeLength = -1 Then
                            currentZone.IsExternal = True
                            mySourceSet.HasExternalZones = True
                            'Get the valid boundaries for the isExternal flag
                            mySourceSet.ReExport = True
                        Else
                            currentZone.IsExternal = False
                        End If
                    End If
                End If
            End If
            i += 1
        Loop
    End Function

    ''' <summary>
    ''' Collects each distinct daytype used by calendar days 1 to 365, compared by object identity
    ''' with Is. An IC whose count of matching daytypes differs from that total gets every calendar
    ''' daytype set on it. Example: the calendar uses two daytypes and the IC holds one, so the
    ''' count is 1 against 2 and both are set. The last IC is returned, or Nothing when the zone has
    ''' none.
    ''' </summary>
    Public Function GetNCMIC(myBuilding As TBD.Building, myZone As TBD.zone, thread As BackgroundWorker) As TBD.InternalCondition
        'GetNCMIC - make sure each IC of the zone holds every daytype used by the calendar
        '	and return the last IC
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim no As Integer
        Dim tempt As Integer
        Dim found As Boolean
        Dim myIC As TBD.InternalCondition
        Dim myDayType As TBD.dayType
        Dim tempday As TBD.day
        Dim myCalendar As TBD.Calendar
        Dim daytypes As Microsoft.VisualBasic.Collection

        daytypes = New Microsoft.VisualBasic.Collection
        myCalendar = myBuilding.GetCalendar

        For j = 1 To 365
            tempday = myCalendar.days(j)

            ' The Collection is 1-based. On the first day it is empty, so that day's daytype is
            ' always added.
            no = daytypes.Count
            For k = 1 To no
                found = False
                If daytypes.Item(k) Is tempday.dayType Then
                    found = True
                    Exit For
                End If
            Next

            If found = False Then
                daytypes.Add(tempday.dayType)
            End If
        Next

        GetNCMIC = Nothing

        i = 0
        Do While myZone.GetIC(i) IsNot Nothing
            myIC = myZone.GetIC(i)

            tempt = 0
            j = 0
            Do While myIC.GetDayType(j) IsNot Nothing
                myDayType = myIC.GetDayType(j)

                no = daytypes.Count
                For k = 1 To no
                    found = False
                    If daytypes.Item(k) Is myDayType Then
                        tempt += 1
                        Exit For
                    End If
                Next
                j += 1
            Loop

            'add the daytypes if the IC does not hold them all
            If Not tempt = daytypes.Count Then
                If thread IsNot Nothing Then thread.ReportProgress(-3, myIC.name & " is missing some daytypes; resolving.")
                ' bSavePostImport records that the TBD was altered during import.
                bSavePostImport = True
                For Each tbdDayType As TBD.dayType In daytypes
                    myIC.SetDayType(tbdDayType, True)
                Next
            End If

            GetNCMIC = myIC

            i += 1
        Loop
    End Function

    '''<summary>
    ''' Checks building elements for correct construction and duplicate zone group names
    ''' </summary>
    ''' <param name="tbdBuilding">tbd building</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function isSourceTBDOkay(tbdBuilding As TBD.Building, Optional thethread As BackgroundWorker = Nothing) As Boolean
        ' Every check runs even after a failure, and each failure sets the result to False.
        ' Without a worker, each message overwrites Project.LastError, so only the last failure is
        ' kept there.
        isSourceTBDOkay = True
        Dim x As Integer
        Dim y As Integer
        Dim bNoBElement As Boolean
        Dim bNoZoneGroup As Boolean
        Dim thiszonegpname As String
        Dim thatzonegpname As String
        Dim noZone As Boolean
        Dim strMessage As String
        Dim tbdElement As TBD.buildingElement
        Dim strWeatherFile As String

        bNoBElement = True
        x = 0
        Do While tbdBuilding.GetBuildingElement(x) IsNot Nothing
            tbdElement = tbdBuilding.GetBuildingElement(x)
            If tbdElement.ghost = 0 Then
                Try
                    ' GetConstruction throwing is taken to mean that the non-ghost element has no
                    ' construction.
                    tbdElement.GetConstruction()
                Catch ex As Exception
                    strMessage = "Assign a construction to the " & tbdElement.name & " building element."
                    If thethread IsNot Nothing Then
                        thethread.ReportProgress(-2, strMessage)
                    Else
                        Project.LastError.strMessage = strMessage
                    End If
                    isSourceTBDOkay = False
                End Try

            End If

            'additional checks on model integrity required in V4.1
            'i.   Model must have at least one Building Element.
            'i.   Model must have at least one Zone.
            '(This must be a fully specified Zone which has IC with a valid InternalGain and Activity.)
            'Model must have at least one Zone Group.

            bNoBElement = False
            x += 1
        Loop
        bNoZoneGroup = True
        x = 0
        Do While tbdBuilding.GetZoneGroup(x) IsNot Nothing
            thiszonegpname = tbdBuilding.GetZoneGroup(x).name
            ' Names are compared pairwise with each later group. A name used three times produces
            ' three messages, for the pairs 0-1, 0-2 and 1-2.
            y = x + 1
            Do While tbdBuilding.GetZoneGroup(y) IsNot Nothing
                thatzonegpname = tbdBuilding.GetZoneGroup(y).name
                If thiszonegpname = thatzonegpname Then
                    strMessage = "Zone Group names must be unique. Duplicate zone group name " & thiszonegpname
                    If thethread IsNot Nothing Then
                        thethread.ReportProgress(-2, strMessage)
                    Else
                        Project.LastError.strMessage = strMessage
                    End If
                    isSourceTBDOkay = False
                End If
                y += 1
            Loop
            bNoZoneGroup = False
            x += 1
        Loop

        noZone = True
        x = 0
        Do While tbdBuilding.GetZone(x) IsNot Nothing
            ' At least one zone must pass ZoneOKToImport, the same filter the import uses; the
            ' loop stops at the first one.
            If ZoneOKToImport(tbdBuilding.GetZone(x)) Then
                noZone = False
                Exit Do
            End If
            x += 1
        Loop

        If bNoBElement = True Then
            strMessage = "Model must have at least one Building Element."
            If thethread IsNot Nothing Then
                thethread.ReportProgress(-2, strMessage)
            Else
                Project.LastError.strMessage = strMessage
            End If
            isSourceTBDOkay = False
        End If

        If bNoZoneGroup = True Then
            strMessage = "Model must have at least one Zone Group."
            If thethread IsNot Nothing Then
                thethread.ReportProgress(-2, strMessage)
            Else
                Project.LastError.strMessage = strMessage
            End If
            isSourceTBDOkay = False
        End If

        If noZone = True Then
            strMessage = "Model must have at least one Zone."
            If thethread IsNot Nothing Then
                thethread.ReportProgress(-2, strMessage)
            Else
                Project.LastError.strMessage = strMessage
            End If
            isSourceTBDOkay = False
        End If

        ' WeatherFile is reset to Unknown first, so a missing weather year leaves it Unknown. A
        ' conversion result of 0 also fails the check.
        WeatherFile = WeatherFileEnum.Unknown
        If Not tbdBuilding.GetWeatherYear Is Nothing Then
            strWeatherFile = tbdBuilding.GetWeatherYear.name
            WeatherFile = Functions.StringToWeatherFile(strWeatherFile)
            If WeatherFile = 0 Then
                strMessage = "Unknown weather file for Part L calculations"
                If thethread IsNot Nothing Then
                    thethread.ReportProgress(-2, strMessage)
                Else
                    Project.LastError.strMessage = strMessage
                End If
                isSourceTBDOkay = False
            End If
        Else
            strMessage = "No weather file for Part L calculations"
            If thethread IsNot Nothing Then
                thethread.ReportProgress(-2, strMessage)
            Else
                Project.LastError.strMessage = strMessage
            End If
            isSourceTBDOkay = False
        End If


    End Function

End Class
