' Builds the reference model for one source set by copying the notional TBD file into the current
' run directory under a "_reference" name, registering it as a new BuildingSet, opening it as a
' TBD COM document, running it through a fixed sequence of edits and saving it. The sequence
' clears design days, calls CheckAirscoops, replaces constructions and glazing with reference
' building elements (ReferenceBE), calls ICRemoveUnused, splits internal conditions by system type
' (ICBySystemTypeOnly), sets daylight factors and lighting-driven conditions, calculates building
' alpha and adds an NCM heating design day. When a BackgroundWorker is supplied it receives
' percentage steps, label/number pairs at progress -1 and, on failure, the callLine code at
' progress -10. Cancellation is polled between most stages, and the COM document is released in
' the Finally block on every exit path.
Imports TBD
Imports TCD
Imports TPD
Imports EDSL.Controls
Imports TPDx2021

Partial Public Class Building

    ''' <summary>
    ''' Returns True when data is not a SourceSet (nothing is done) or when every stage completes.
    ''' Returns False on cancellation, on a file that TryOpenFile rejects, on a failed TBD open or
    ''' on any exception. The type test is an exact match, so a subclass of SourceSet is skipped as
    ''' well. A Nothing data makes data.GetType throw, which is caught and reported with callLine
    ''' 2043.
    ''' </summary>
    Public Function GenerateReference(data As Object, Optional bgw As System.ComponentModel.BackgroundWorker = Nothing) As Boolean
        Dim theResult As Boolean = True
        ' Error code sent with progress -10 from the Catch block. It is reassigned before each
        ' stage so the listener can tell where the exception came from, and it starts at 2043 for
        ' anything that fails before the run-directory check.
        Dim callLine As Integer = 2043
        ' Label of the current stage, sent with progress updates. It is sent again with the final
        ' 15% report, so after an exception that report carries the label of the stage that was
        ' running.
        Dim myStep As String = ""
        ' Declared outside Try so the Finally block can release the COM document on every exit,
        ' including the early Return False paths.
        Dim referenceTBD As TBD.TBDDocument = Nothing
        Try


            myStep = "Opening TBD File"
            If bgw IsNot Nothing Then bgw.ReportProgress(1, myStep)

            ' Returning from inside Try still runs Finally but skips the "Completed" report at the
            ' end of the function; the same holds for every later cancellation check.
            If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
                Return False
            End If

            If data.GetType Is GetType(SourceSet) Then

                Dim thePair As SourceSet = DirectCast(data, SourceSet)
                ' Walks the run's reference BuildingSets backwards so that Remove does not shift
                ' the positions still to be visited. A set is removed when its SourceSet is the
                ' same object as thePair, so a rerun replaces its entry instead of adding a second
                ' one. The test sits inside the loop over the project's SourceSets, so when that
                ' collection is empty nothing is removed.
                For r As Integer = Me.Project.CurrentRun.ReferenceFileSet.BuildingSet.Count - 1 To 0 Step -1
                    Dim foundSourceSet As Boolean = False
                    Dim foundBuilding As BuildingSet = Me.Project.CurrentRun.ReferenceFileSet.BuildingSet.Item(r)
                    For Each someSourceSet In Me.Project.Building.SourceSets
                        If foundBuilding.SourceSet Is thePair Then
                            foundSourceSet = True
                            Exit For
                        End If
                    Next
                    If foundSourceSet Then
                        Me.Project.CurrentRun.ReferenceFileSet.BuildingSet.Remove(foundBuilding)
                    End If
                Next

                If thePair IsNot Nothing Then
                    ' Stops before copying when the notional file cannot be opened.
                    If FileAccess.TryOpenFile(thePair.NotionalTBD.FilePath) = False Then Return False

                    ' Replace with count -1 and CompareMethod.Text swaps every ".tbd" in any
                    ' letter case, so "Office.TBD" becomes "Office_reference.tbd". Only the last
                    ' path segment is kept and joined to the run directory.
                    Dim refTBDFilePath As String = Replace(thePair.NotionalTBD.FilePath, ".tbd", "_reference.tbd", 1, -1, CompareMethod.Text)
                    Dim filePathList = refTBDFilePath.Split(IO.Path.DirectorySeparatorChar)
                    Dim refTBDFileName = filePathList(filePathList.Length - 1)

                    refTBDFilePath = Me.Project.CurrentRun.RunDirectory & IO.Path.DirectorySeparatorChar & refTBDFileName

                    ' A missing run directory is raised as an exception so that it reaches the
                    ' Catch block with code 2055.
                    If My.Computer.FileSystem.DirectoryExists(Me.Project.CurrentRun.RunDirectory) = False Then
                        callLine = 2055
                        Throw New Exception
                    End If

                    ' Overwrite is True, so a reference file left by an earlier run is replaced.
                    System.IO.File.Copy(thePair.NotionalTBD.FilePath, refTBDFilePath, True)

                    ' The set is registered before any edits, so it stays in the run's list even
                    ' if a later stage fails or is cancelled.
                    Dim newBuildingSet As New BuildingSet
                    newBuildingSet.SourceSet = thePair
                    newBuildingSet.TBDFile.FilePath = refTBDFilePath 'Need to set tbd file path here so that alternative solutions can refer from later steps
                    Me.Project.CurrentRun.ReferenceFileSet.BuildingSet.Add(newBuildingSet)

                    If FileAccess.TryOpenFile(refTBDFilePath) = False Then Return False

                    If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
                        Return False
                    End If

                    callLine = 2044
                    referenceTBD = Nothing
                    ' referenceTBD is reset to Nothing first, and the COM object is then created
                    ' through Retry.RetryAction.
                    Retry.RetryAction(Sub() referenceTBD = New TBD.TBDDocument, 5, 100)
                    ' open returning 0 means failure. The document is released and set to Nothing
                    ' here so that the Finally block does not release it a second time.
                    If referenceTBD.open(refTBDFilePath) = 0 Then
                        FileAccess.ClearCOMObject(referenceTBD)
                        referenceTBD = Nothing
                        MsgBox("Unable to open reference tbd file.", vbOKOnly, "Error")
                        Return False
                    End If

                    Dim tbdBuilding As TBD.Building = referenceTBD.Building
                    ' Existing design days are removed at the start; CreateNCMHeatingDesignDay
                    ' adds a heating design day near the end.
                    tbdBuilding.ClearDesignDays()

                    If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
                        Return False
                    End If

                    myStep = "Removing Airscoops"
                    callLine = 2045
                    If bgw IsNot Nothing Then bgw.ReportProgress(2, myStep)

                    CheckAirscoops(tbdBuilding)

                    If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
                        Return False
                    End If

                    myStep = "Setting Reference Building Elements"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(3, myStep)

                        ' Progress -1 carries a two-item Collection, a label and an integer,
                        ' instead of a percentage. The same shape is sent before each major stage
                        ' and for the final "Completed" message.
                        Dim stp As New Microsoft.VisualBasic.Collection
                        stp.Add("Setting building elements")
                        stp.Add(26)
                        bgw.ReportProgress(-1, stp)
                    End If

                    callLine = 2046
                    ' Reference elements and glazing are applied first, so every later stage works
                    ' on the building after these replacements.
                    ReferenceBE(tbdBuilding, Project, thePair)

                    If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
                        Return False
                    End If

                    callLine = 2054
                    ' Runs before ICBySystemTypeOnly copies and splits the internal conditions.
                    Me.Project.Building.ICRemoveUnused(tbdBuilding, bgw)

                    If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
                        Return False
                    End If

                    myStep = "Setting Internal Conditions by System Type"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(4, myStep)

                        Dim stp As New Microsoft.VisualBasic.Collection
                        stp.Add("Setting internal conditions")
                        stp.Add(21)
                        bgw.ReportProgress(-1, stp)
                    End If

                    callLine = 2047
                    ICBySystemTypeOnly(tbdBuilding, thePair)

                    If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
                        Return False
                    End If

                    myStep = "Calculating Daylight Factors"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(6, myStep)

                        Dim stp As New Microsoft.VisualBasic.Collection
                        stp.Add("Calculating daylight factors")
                        stp.Add(22)
                        bgw.ReportProgress(-1, stp)
                    End If

                    callLine = 2048
                    ' Daylight factors are calculated here and written into the TBD file by
                    ' SetDFTBDValues before the lighting-gain adjustments. No cancellation check
                    ' separates that write from ICByDaylightStrategy.
                    CalcDF(tbdBuilding, BuildFileType.Reference, thePair)

                    If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
                        Return False
                    End If

                    callLine = 2049
                    myStep = "Setting Daylight Factors"
                    If bgw IsNot Nothing Then bgw.ReportProgress(7, myStep)
                    SetDFTBDValues(tbdBuilding, BuildFileType.Reference, thePair, bgw)

                    myStep = "Adjusting Internal Conditions by Lighting Gain"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(8, myStep)

                        Dim stp As New Microsoft.VisualBasic.Collection
                        stp.Add("Adjusting internal conditions")
                        stp.Add(24)
                        bgw.ReportProgress(-1, stp)
                    End If

                    callLine = 2049
                    ' callLine stays at 2049, the same code set before SetDFTBDValues, so a
                    ' failure in either call reports the same number.
                    Me.Project.Building.ICByDaylightStrategy(tbdBuilding, thePair, AddressOf ReferenceLighting.ReferenceDaylightStrategyComparerForICSplitting)

                    callLine = 2050
                    ICAdjustLightingGain(tbdBuilding, BuildFileType.Reference, thePair, bgw)

                    If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
                        Return False
                    End If

                    callLine = 2051
                    myStep = "Adjusting Internal Conditions for Reference"
                    If bgw IsNot Nothing Then bgw.ReportProgress(10, myStep)
                    AdjustICReference(tbdBuilding, thePair)

                    If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
                        Return False
                    End If

                    myStep = "Calculating Building Alpha"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(12, myStep)

                        Dim stp As New Microsoft.VisualBasic.Collection
                        stp.Add("Calculating building alpha")
                        stp.Add(23)
                        bgw.ReportProgress(-1, stp)
                    End If

                    callLine = 2052
                    ' Building alpha is calculated after all internal-condition adjustments.
                    CalcBuildingAlpha(tbdBuilding, BuildFileType.Reference, thePair)

                    If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
                        Return False
                    End If

                    myStep = "Creating NCM Design Day"
                    If bgw IsNot Nothing Then
                        bgw.ReportProgress(14, myStep)

                        Dim stp As New Microsoft.VisualBasic.Collection
                        stp.Add("Creating NCM design day")
                        stp.Add(15)
                        bgw.ReportProgress(-1, stp)
                    End If

                    callLine = 2053
                    CreateNCMHeatingDesignDay(tbdBuilding)

                    If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
                        Return False
                    End If

                    ' Only a fully processed document is saved. Every early return leaves the
                    ' copied file without this save and leaves its BuildingSet registered.
                    referenceTBD.save()
                    FileAccess.ClearCOMObject(referenceTBD)
                    referenceTBD = Nothing
                End If
            End If
        Catch ex As Exception
            ' Exceptions are not rethrown. The worker gets the callLine code at progress -10, and
            ' the function falls through to the completion report and returns False.
            If bgw IsNot Nothing Then bgw.ReportProgress(-10, callLine)
            theResult = False
        Finally
            ' Releases the COM document after cancellation, early return or exception. The normal
            ' path has already released it and set it to Nothing.
            If referenceTBD IsNot Nothing Then
                FileAccess.ClearCOMObject(referenceTBD)
                referenceTBD = Nothing
            End If
        End Try

        ' Reached after success, after a non-SourceSet input or after a caught exception, but not
        ' after any Return inside Try.
        If bgw IsNot Nothing Then
            bgw.ReportProgress(15, myStep)

            Dim stp As New Microsoft.VisualBasic.Collection
            stp.Add("Completed")
            stp.Add(7)
            bgw.ReportProgress(-1, stp)
        End If

        ' A cancellation requested during the final reports still turns a successful run into
        ' False.
        If bgw IsNot Nothing AndAlso bgw.CancellationPending = True Then
            Return False
        End If

        Return theResult

    End Function

    ''' <summary>
    ''' For each internal condition, its zones are grouped by the system type of their TPDx zone.
    ''' The first type found keeps the original condition, and each further type gets a copy made by
    ''' AddIC, to which its zones are moved. Example: an IC at index 2 whose zones have types A, B,
    ''' A, C keeps the A zones, while copies whose names gain "_st_2-1" and "_st_2-2" take the B and
    ''' C zones.
    ''' </summary>
    Private Sub ICBySystemTypeOnly(ByVal tbdBuilding As TBD.Building, mySourceSet As SourceSet)
        'Remove from proposed IC all but default occupancy profile and add new ICs for each proposed system type
        'Assign new IC to all zones along with window opening control of current IC

        Dim tbdIC As TBD.InternalCondition
        Dim tbdSecondIC As TBD.InternalCondition
        Dim tbdZone As TBD.zone

        Dim tpdXZone As TPDx2021.Zone

        Dim icSuccess As Boolean

        Dim sizeCounter As Integer

        ' Index-based walk that ends at the first index where GetIC returns Nothing.
        Dim icCounter As Integer = 0
        Do Until tbdBuilding.GetIC(icCounter) Is Nothing
            tbdIC = tbdBuilding.GetIC(icCounter)

            ' Holds one representative TPDx zone per distinct system type, in the order first
            ' seen. Its position becomes the second suffix number of the copied condition.
            Dim systemTypes As New Collections.ObjectModel.Collection(Of TPDx2021.Zone)

            Dim zoneNumber As Integer = 0

            Do Until tbdIC.GetZone(zoneNumber) Is Nothing
                tbdZone = tbdIC.GetZone(zoneNumber)

                ' Zones rejected by ZoneOKToImport are skipped silently in both zone walks.
                If ZoneOKToImport(tbdZone) = False Then
                    'The zone does not exist in TPDx. i.e.  A zone that had been imported from a previous version of TPDx, then deleted.
                    zoneNumber += 1
                    Continue Do
                End If

                tpdXZone = Me.TPDxSource.ZoneByGUID(tbdZone.GUID)

                'If no system, not needed. If existing system, only need one example
                If tpdXZone Is Nothing Then
                    ' An unmatched zone is reported in a message box and contributes no system
                    ' type.
                    MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & tbdIC.name & "' not found in zones list.", vbOKOnly, "Error")
                Else
                    Dim foundIt As Boolean = False
                    For sizeCounter = 0 To systemTypes.Count - 1
                        ' -1 stands for "no system", so all zones without a system form one shared
                        ' group and are compared like any other type.
                        Dim existingSystemType As tpdxEnums.SystemType = -1
                        Dim newSystemType As tpdxEnums.SystemType = -1
                        If systemTypes(sizeCounter).System IsNot Nothing Then existingSystemType = systemTypes(sizeCounter).System.Type
                        If tpdXZone.System IsNot Nothing Then newSystemType = tpdXZone.System.Type

                        If existingSystemType = newSystemType Then
                            foundIt = True
                            Exit For
                        End If
                    Next

                    If foundIt = False Then
                        systemTypes.Add(tpdXZone)
                    End If
                End If
                zoneNumber += 1
            Loop

            ' Index 0 is the first type found and stays on the original condition.
            For sizeCounter = 0 To systemTypes.Count - 1
                'Default, do nothing!
                If Not (sizeCounter = 0) Then
                    tbdSecondIC = tbdBuilding.AddIC(tbdIC)
                    ' Suffix is the condition index and the type index, e.g. "_st_0-1" for the
                    ' second type of the first condition.
                    tbdSecondIC.name = tbdSecondIC.name & "_st_" & CType(icCounter, String) & "-" & CType(sizeCounter, String)

                    zoneNumber = 0
                    ' Walks the original condition's zones again. The index advances only for
                    ' skipped zones, missing zones and zones of another type.
                    Do Until tbdIC.GetZone(zoneNumber) Is Nothing
                        tbdZone = tbdIC.GetZone(zoneNumber)

                        If ZoneOKToImport(tbdZone) = False Then
                            'The zone does not exist in TPDx. i.e.  A zone that had been imported from a previous version of TPDx, then deleted.
                            zoneNumber += 1
                            Continue Do
                        End If

                        tpdXZone = Me.TPDxSource.ZoneByGUID(tbdZone.GUID)

                        'If no system, not needed. If existing system, only need one example
                        If tpdXZone Is Nothing Then
                            MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & tbdIC.name & "' not found in zones list.", vbOKOnly, "Error")
                            zoneNumber += 1
                        Else
                            Dim zoneSystemType As tpdxEnums.SystemType = -1
                            Dim defaultSystemType As tpdxEnums.SystemType = -1
                            If systemTypes(sizeCounter).System IsNot Nothing Then zoneSystemType = systemTypes(sizeCounter).System.Type
                            If tpdXZone.System IsNot Nothing Then defaultSystemType = tpdXZone.System.Type
                            If zoneSystemType = defaultSystemType Then
                                ' AssignIC is called with True for the copy and False for the
                                ' original. The index is not advanced, so the same position is
                                ' read again and the loop moves past this zone only once the
                                ' second call has taken it out of tbdIC's zone list.
                                icSuccess = tbdZone.AssignIC(tbdSecondIC, True)
                                icSuccess = tbdZone.AssignIC(tbdIC, False)
                            Else
                                zoneNumber += 1
                            End If
                        End If
                    Loop
                End If
            Next

            icCounter += 1
        Loop

    End Sub

    Private Sub ReferenceBE(ByVal tbdBuilding As TBD.Building, theProject As Project, mySourceSet As SourceSet)
        ' A Nothing dictionary aborts with an exception. Each of the fifteen construction names
        ' used below must also be present, or the ConcurrentDictionary indexer throws
        ' KeyNotFoundException.
        Dim refConstructionDict As System.Collections.Concurrent.ConcurrentDictionary(Of String, TCD.Construction) = Me.Project.Building.ReferenceConstructionsDict
        If refConstructionDict Is Nothing Then Throw New Exception("The Reference Constructions Folder could not be found in the given TCD file")

        Dim theTBDBuildingElement As TBD.buildingElement
        ' Each role gets a new building element. All later tests compare surfaces against these
        ' objects with Is, so they depend on surfaces pointing at these exact instances.
        Dim groundFloorBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Ground Floor", RGB(64, 128, 128), CType(11, TBD.BuildingElementType), refConstructionDict("Reference Ground Floor"))
        Dim floorBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Floor", RGB(128, 255, 255), CType(19, TBD.BuildingElementType), refConstructionDict("Reference Floor"))
        Dim externalWallBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference External Wall", RGB(255, 180, 0), CType(2, TBD.BuildingElementType), refConstructionDict("Reference External Wall"))
        Dim internalWallBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Internal Wall", RGB(125, 125, 125), CType(1, TBD.BuildingElementType), refConstructionDict("Reference Internal Wall"))
        Dim internalFloorBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Internal Floor", RGB(128, 255, 255), CType(4, TBD.BuildingElementType), refConstructionDict("Reference Internal Floor"))
        Dim internalWindowBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Internal Window", RGB(0, 0, 255), CType(12, TBD.BuildingElementType), refConstructionDict("Reference Internal Window"))
        Dim frameBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Frame", RGB(125, 125, 125), CType(15, TBD.BuildingElementType), refConstructionDict("Reference Frame"))
        Dim roofBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Roof", RGB(255, 128, 128), CType(3, TBD.BuildingElementType), refConstructionDict("Reference Roof"))
        Dim pedestrianDoorBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Pedestrian Door", RGB(120, 120, 60), CType(14, TBD.BuildingElementType), refConstructionDict("Reference Pedestrian Door"))
        Dim vehicleAccessBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Vehicle Access Door", RGB(120, 120, 60), CType(14, TBD.BuildingElementType), refConstructionDict("Reference Vehicle Access Door"))
        Dim displayWindowBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Display Window", RGB(0, 0, 255), CType(12, TBD.BuildingElementType), refConstructionDict("Reference Display Window"))
        Dim window1BE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Glazing 1", RGB(0, 0, 255), CType(12, TBD.BuildingElementType), refConstructionDict("Reference Glazing 1"))
        Dim window2BE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Glazing 2", RGB(0, 0, 255), CType(12, TBD.BuildingElementType), refConstructionDict("Reference Glazing 2"))
        Dim window3flatBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Glazing 3 Flat", RGB(0, 0, 255), CType(13, TBD.BuildingElementType), refConstructionDict("Reference Glazing 3 Flat"))
        Dim window3pitchedBE As TBD.buildingElement = TBDHelpers.GenerateNewBE(tbdBuilding, "Reference Glazing 3 Pitched", RGB(0, 0, 255), CType(13, TBD.BuildingElementType), refConstructionDict("Reference Glazing 3 Pitched"))

        Dim buildLoopCounter As Integer = 0

        ' First pass over the existing elements. Each element the source set knows by GUID is
        ' remapped by its BEType: doors and display windows on exposed surfaces, floors on exposed
        ' or ground surfaces, and internal floors, walls and windows on internal surfaces. Other
        ' types and unknown GUIDs are left to the surface pass below.
        Do Until tbdBuilding.GetBuildingElement(buildLoopCounter) Is Nothing
            theTBDBuildingElement = tbdBuilding.GetBuildingElement(buildLoopCounter)
            If mySourceSet.BEByGUID(theTBDBuildingElement.GUID) IsNot Nothing Then
                Select Case mySourceSet.BEByGUID(theTBDBuildingElement.GUID).BEType
                    Case BuildingElementType.PedestrianDoors
                        TBDBuildingElementHelpers.ChangeBEAssignedToExposedSurfaces(theTBDBuildingElement, pedestrianDoorBE)
                    Case BuildingElementType.VehicleAccessDoors
                        TBDBuildingElementHelpers.ChangeBEAssignedToExposedSurfaces(theTBDBuildingElement, vehicleAccessBE)
                    Case BuildingElementType.DisplayWindows
                        TBDBuildingElementHelpers.ChangeBEAssignedToExposedSurfaces(theTBDBuildingElement, displayWindowBE)
                    Case BuildingElementType.ExposedAndGroundFloors
                        TBDBuildingElementHelpers.ChangeBEAssignedToExposedOrGroundSurfaces(theProject, theTBDBuildingElement, floorBE, floorBE, groundFloorBE, groundFloorBE)
                    Case BuildingElementType.InternalFloors
                        TBDBuildingElementHelpers.ChangeBEAssignedToInternalSurfaces(theTBDBuildingElement, internalFloorBE)
                    Case BuildingElementType.InternalWalls
                        TBDBuildingElementHelpers.ChangeBEAssignedToInternalSurfaces(theTBDBuildingElement, internalWallBE)
                    Case BuildingElementType.InternalWindows
                        TBDBuildingElementHelpers.ChangeBEAssignedToInternalSurfaces(theTBDBuildingElement, internalWindowBE)
                End Select
            End If
            buildLoopCounter += 1
        Loop

        Dim zoneCounter As Integer = 0
        Dim tbdZone As TBD.zone
        Dim surfaceCounter As Integer
        Dim tbdZoneSurface As TBD.zoneSurface
        Dim theOriginalBuildingElementName As String

        ' Second pass, per zone surface. Type-1 surfaces that are not already on the reference
        ' door, display window or floor elements are moved onto the reference wall or roof, and
        ' "-pane" or "-frame" surfaces that have a parent are merged back into that parent.
        Do Until tbdBuilding.GetZone(zoneCounter) Is Nothing
            tbdZone = tbdBuilding.GetZone(zoneCounter)
            surfaceCounter = 0

            tbdZoneSurface = tbdZone.GetSurface(surfaceCounter)
            Do Until tbdZoneSurface Is Nothing
                theTBDBuildingElement = tbdZoneSurface.buildingElement
                theOriginalBuildingElementName = theTBDBuildingElement.name

                ' Correct to (included in proposed) BE via CSV
                If ((Right(theOriginalBuildingElementName, 5) = "-pane") Or (Right(theOriginalBuildingElementName, 6) = "-frame")) And tbdZoneSurface.type = CType(1, TBD.SurfaceType) And (theTBDBuildingElement IsNot pedestrianDoorBE) And (theTBDBuildingElement IsNot vehicleAccessBE) And (theTBDBuildingElement IsNot displayWindowBE) And (theTBDBuildingElement IsNot floorBE) Then

                    ' For a pane or frame with a parent room surface, its area is added to the
                    ' parent's zone surface and its internal area to the parent room surface
                    ' before it is deleted, so the host keeps the full area once the proposed
                    ' opening is gone. surfaceCounter is not advanced because the deletion moves
                    ' the next surface into this index.
                    If tbdZoneSurface.GetRoomSurface(0).parentSurface IsNot Nothing Then
                        Dim rs As TBD.RoomSurface = tbdZoneSurface.GetRoomSurface(0).parentSurface
                        If rs IsNot Nothing Then
                            With rs.zoneSurface
                                .area = .area + tbdZoneSurface.area
                            End With
                            rs.area = rs.area + tbdZoneSurface.internalArea
                            tbdZoneSurface = Nothing
                            If tbdZone.DeleteSurface(surfaceCounter) Then
                                'i.e. Window has been successfully deleted)
                            End If
                        Else
                            surfaceCounter += 1
                        End If

                        ' Fix for double deletion V1-78
                    Else
                        ' Without a parent, the surface itself is reassigned and the index is not
                        ' advanced. On the next pass the same surface carries a reference element
                        ' whose name no longer ends in "-pane" or "-frame", so the other branch
                        ' reassigns it again and moves on.
                        If tbdZoneSurface.inclination >= 70 Then
                            tbdZoneSurface.buildingElement = externalWallBE
                        Else
                            tbdZoneSurface.buildingElement = roofBE
                        End If
                    End If

                Else
                    ' Fix for potential wrongly assigned BE V1-78
                    If tbdZoneSurface.type = CType(1, TBD.SurfaceType) And (theTBDBuildingElement IsNot pedestrianDoorBE) And (theTBDBuildingElement IsNot vehicleAccessBE) And (theTBDBuildingElement IsNot displayWindowBE) And (theTBDBuildingElement IsNot floorBE) Then

                        ' Threshold 70: an inclination of 90 goes to the reference external wall
                        ' and 30 to the reference roof. Only the door, display window and floor
                        ' elements are excluded here.
                        If tbdZoneSurface.inclination >= 70 Then
                            tbdZoneSurface.buildingElement = externalWallBE
                        Else
                            tbdZoneSurface.buildingElement = roofBE
                        End If
                    End If
                    surfaceCounter += 1
                End If

                tbdZoneSurface = tbdZone.GetSurface(surfaceCounter)
            Loop
            zoneCounter += 1
        Loop

        'add reference windows (these will overwrite proposed windows!)
        Dim newX As TBD.RoomSurface
        Dim dashX As TBD.zoneSurface

        ' wwr2 and wwr1 split wall openings into 0.9 glazing and 0.1 frame. wwr4 and wwr3 split
        ' roof openings into 0.7 and 0.3, each scaled by 0.2, so roof openings total 20% of the
        ' surface.
        Dim wwr1 As Single = 0.1
        Dim wwr2 As Single = 0.9
        Dim wwr3 As Single = 0.3
        Dim wwr4 As Single = 0.7
        Dim baseCounter As Integer

        ' totalWindowArea is reused: first as a percentage in the gFactor loop, then as the host
        ' surface's internal area when child areas are taken from room surfaces.
        Dim totalWindowArea As Single = 0
        ' Arrays dimensioned (3) hold indices 0 to 3 and are indexed by each zone's RefBuildType
        ' value.
        Dim primaryLightingArea(3) As Single
        Dim pedestrianGlazingArea(3) As Single

        Dim daylightAreas_base(3) As Single

        Dim gFactor(3) As Single

        Dim refBuildingType As RefBuildType

        baseCounter = 0
        Do
            primaryLightingArea(baseCounter) = 0
            pedestrianGlazingArea(baseCounter) = 0
            daylightAreas_base(baseCounter) = 0
            gFactor(baseCounter) = 0
            totalWindowArea = 0
            baseCounter += 1
        Loop Until baseCounter > 3

        'Count Proposal Areas
        zoneCounter = 0
        ' Sums the internal area of type-1 reference-wall surfaces with inclination below 170, and
        ' of type-1 door and display-window surfaces, for each reference building type. Zones
        ' without a TPDx system add nothing.
        Do Until tbdBuilding.GetZone(zoneCounter) Is Nothing
            tbdZone = tbdBuilding.GetZone(zoneCounter)

            If ZoneOKToImport(tbdZone) = False Then
                'The zone does not exist in TPDx. i.e.  A zone that had been imported from a previous version of TPDx, then deleted.
                zoneCounter += 1
                Continue Do
            End If

            Dim theAssociatedTPDXZone As TPDx2021.Zone = TPDxSource.ZoneByGUID(tbdZone.GUID)
            ' Two lookups by the same GUID: TPDxSource.ZoneByGUID supplies the System tested
            ' below, and GetZoneByGUID supplies the ActivityID.
            Dim tpdxZone As Zone = GetZoneByGUID(tbdZone.GUID)

            refBuildingType = RefBuildType.Other
            ' ActivityID is tested as a Boolean, so a value that converts to False keeps
            ' RefBuildType.Other. The same rule is repeated in the window pass, so both passes use
            ' the same array index for a zone.
            If tpdxZone IsNot Nothing AndAlso tpdxZone.ActivityID Then
                refBuildingType = UKBRData2021.Project.ActivityLookupv2021(tpdxZone.ActivityID).refBuildingType
            End If

            If theAssociatedTPDXZone.System IsNot Nothing Then
                surfaceCounter = 0
                Do Until tbdZone.GetSurface(surfaceCounter) Is Nothing
                    tbdZoneSurface = tbdZone.GetSurface(surfaceCounter)
                    theTBDBuildingElement = tbdZoneSurface.buildingElement
                    theOriginalBuildingElementName = theTBDBuildingElement.name

                    If tbdZoneSurface.type = CType(1, TBD.SurfaceType) And (theTBDBuildingElement Is externalWallBE) And (tbdZoneSurface.inclination < 170) Then
                        primaryLightingArea(refBuildingType) = primaryLightingArea(refBuildingType) + tbdZoneSurface.internalArea
                    End If

                    If tbdZoneSurface.type = CType(1, TBD.SurfaceType) And ((theTBDBuildingElement Is pedestrianDoorBE) Or (theTBDBuildingElement Is vehicleAccessBE) Or (theTBDBuildingElement Is displayWindowBE)) Then
                        pedestrianGlazingArea(refBuildingType) = pedestrianGlazingArea(refBuildingType) + tbdZoneSurface.internalArea
                    End If

                    surfaceCounter += 1
                Loop
            End If
            zoneCounter += 1
        Loop

        'Calculate Areas
        baseCounter = 0
        ' Each type starts from a fixed percentage (index 1: 30, 2: 40, 3: 15), subtracts the
        ' percentage of its counted area that is doors and display windows, clamps results below
        ' 0.01 to zero and divides by 100. Example: 10 m² of doors and 90 m² of wall under index 2
        ' give 40 − 10 = 30, so gFactor is 0.3. Index 0 starts from the zero left by the reset
        ' loop, so its factor comes out 0, and a type with no counted area also gets 0.
        Do

            daylightAreas_base(baseCounter) = pedestrianGlazingArea(baseCounter) + primaryLightingArea(baseCounter)
            If daylightAreas_base(baseCounter) = 0 Then
                gFactor(baseCounter) = 0
            Else
                Select Case baseCounter
                    Case 1
                        totalWindowArea = 30
                    Case 2
                        totalWindowArea = 40
                    Case 3
                        totalWindowArea = 15
                    Case 4
                        totalWindowArea = 0
                End Select
                totalWindowArea = totalWindowArea - (pedestrianGlazingArea(baseCounter) / daylightAreas_base(baseCounter)) * 100
                If totalWindowArea < 0.01 Then totalWindowArea = 0
                gFactor(baseCounter) = totalWindowArea / 100
            End If
            baseCounter += 1
        Loop Until baseCounter > 3

        ' Third pass adds reference openings as child surfaces of type-1 surfaces with internal
        ' area above 0.05, in zones that have a TPDx system. Roofs always get openings; walls get
        ' them only when their type's gFactor is not zero.
        zoneCounter = 0
        'Replace Windows in surfaces with reference buildings elements
        Do Until tbdBuilding.GetZone(zoneCounter) Is Nothing
            tbdZone = tbdBuilding.GetZone(zoneCounter)

            If ZoneOKToImport(tbdZone) = False Then
                'The zone does not exist in TPDx. i.e.  A zone that had been imported from a previous version of TPDx, then deleted.
                zoneCounter += 1
                Continue Do
            End If

            Dim theAssociatedTPDXZone As TPDx2021.Zone = TPDxSource.ZoneByGUID(tbdZone.GUID)
            Dim tpdxZone As Zone = GetZoneByGUID(tbdZone.GUID)

            refBuildingType = RefBuildType.Other
            If tpdxZone IsNot Nothing AndAlso tpdxZone.ActivityID Then
                refBuildingType = UKBRData2021.Project.ActivityLookupv2021(tpdxZone.ActivityID).refBuildingType
            End If

            If theAssociatedTPDXZone.System IsNot Nothing Then
                surfaceCounter = 0
                Do Until tbdZone.GetSurface(surfaceCounter) Is Nothing
                    tbdZoneSurface = tbdZone.GetSurface(surfaceCounter)
                    If tbdZoneSurface.type = CType(1, TBD.SurfaceType) And tbdZoneSurface.internalArea > 0.05 Then
                        theTBDBuildingElement = tbdZoneSurface.buildingElement
                        Select Case True
                            Case theTBDBuildingElement Is roofBE
                                ' Roof glazing child of 0.7 × 0.2 = 14% of the internal area, then
                                ' a frame child of 0.3 × 0.2 = 6%. Each child's area is taken from
                                ' the host's room surfaces in proportion to their size; for
                                ' example, a single 100 m² room surface drops to 86 after the
                                ' glazing child. Room surfaces whose area is not above zero are
                                ' left unchanged.
                                dashX = tbdZoneSurface.AddChildSurface(tbdZoneSurface.internalArea * wwr4 * 0.2)
                                totalWindowArea = tbdZoneSurface.internalArea
                                baseCounter = 0
                                Do Until tbdZoneSurface.GetRoomSurface(baseCounter) Is Nothing
                                    newX = tbdZoneSurface.GetRoomSurface(baseCounter)
                                    If newX.area > 0 Then
                                        newX.area = newX.area - (dashX.internalArea * (newX.area / totalWindowArea))
                                    End If
                                    baseCounter += 1
                                Loop
                                ' A child with an inclination of exactly 0 gets the flat reference
                                ' glazing; any other inclination gets the pitched one.
                                If dashX.inclination = 0 Then
                                    dashX.buildingElement = window3flatBE
                                Else
                                    dashX.buildingElement = window3pitchedBE
                                End If

                                dashX = tbdZoneSurface.AddChildSurface(tbdZoneSurface.internalArea * wwr3 * 0.2)
                                totalWindowArea = tbdZoneSurface.internalArea
                                baseCounter = 0
                                Do Until tbdZoneSurface.GetRoomSurface(baseCounter) Is Nothing
                                    newX = tbdZoneSurface.GetRoomSurface(baseCounter)
                                    If newX.area > 0 Then
                                        newX.area = newX.area - (dashX.internalArea * (newX.area / totalWindowArea))
                                    End If
                                    baseCounter += 1
                                Loop
                                dashX.buildingElement = frameBE

                            ' Proposed window that lie in walls equal or higher than 170 degree are ignored
                            Case theTBDBuildingElement Is externalWallBE And tbdZoneSurface.inclination < 170 And gFactor(refBuildingType) <> 0
                                Dim window2Temp As TBD.buildingElement = Nothing
                                Dim orientation As Single = tbdZoneSurface.orientation
                                ' Compass sector picks the glazing: north, north-east, south and
                                ' north-west get "Reference Glazing 1", while east, south-east,
                                ' south-west and west get "Reference Glazing 2". A boundary value
                                ' falls into the earlier branch, so 67.5 counts as north-east.
                                If orientation >= 337.5 OrElse orientation < 22.5 Then
                                    window2Temp = window1BE 'North
                                ElseIf orientation >= 22.5 AndAlso orientation <= 67.5 Then
                                    window2Temp = window1BE 'North-East
                                ElseIf orientation >= 67.5 AndAlso orientation <= 112.5 Then
                                    window2Temp = window2BE 'East
                                ElseIf orientation >= 112.5 AndAlso orientation <= 157.5 Then
                                    window2Temp = window2BE 'South-East
                                ElseIf orientation >= 157.5 AndAlso orientation <= 202.5 Then
                                    window2Temp = window1BE 'South
                                ElseIf orientation >= 202.5 AndAlso orientation <= 247.5 Then
                                    window2Temp = window2BE 'South-West
                                ElseIf orientation >= 247.5 AndAlso orientation <= 292.5 Then
                                    window2Temp = window2BE 'West
                                ElseIf orientation >= 292.5 AndAlso orientation <= 337.5 Then
                                    window2Temp = window1BE 'North-West
                                End If

                                ' Wall opening area is the surface's internal area times gFactor,
                                ' split 0.9 glazing and 0.1 frame. For example, a 20 m² wall with
                                ' gFactor 0.3 gets 5.4 m² of glazing and 0.6 m² of frame, each
                                ' taken from the room surfaces in proportion to their size, as for
                                ' roofs.
                                dashX = tbdZoneSurface.AddChildSurface(tbdZoneSurface.internalArea * wwr2 * gFactor(refBuildingType))
                                totalWindowArea = tbdZoneSurface.internalArea
                                baseCounter = 0
                                Do Until tbdZoneSurface.GetRoomSurface(baseCounter) Is Nothing
                                    newX = tbdZoneSurface.GetRoomSurface(baseCounter)
                                    If newX.area > 0 Then
                                        newX.area = newX.area - (dashX.internalArea * (newX.area / totalWindowArea))
                                    End If
                                    baseCounter += 1
                                Loop
                                dashX.buildingElement = window2Temp

                                dashX = tbdZoneSurface.AddChildSurface(tbdZoneSurface.internalArea * wwr1 * gFactor(refBuildingType))
                                totalWindowArea = tbdZoneSurface.internalArea
                                baseCounter = 0
                                Do Until tbdZoneSurface.GetRoomSurface(baseCounter) Is Nothing
                                    newX = tbdZoneSurface.GetRoomSurface(baseCounter)
                                    If newX.area > 0 Then
                                        newX.area = newX.area - (dashX.internalArea * (newX.area / totalWindowArea))
                                    End If
                                    baseCounter += 1
                                Loop
                                dashX.buildingElement = frameBE

                        End Select
                    End If
                    surfaceCounter += 1
                Loop
            End If
            zoneCounter += 1

        Loop


    End Sub

End Class
