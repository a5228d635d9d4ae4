' Builds phase-change-material (PCM) zones into a TBD building model, driven by the PCM records in
' the TDE document, each of which names a building element by GUID. First each PCM element's
' construction is split at the PCM layer into inner, outer and, for two insertion points, central
' constructions, with matching building elements. Then one or two thin PCM zones are inserted
' between every affected zone surface and its neighbour or exterior. Module-level fields carry
' state between these steps: snapshots refreshed by the update methods, the current
' inner/outer/central elements that setupIOBuildingElements loads before the create functions use
' them, and the zone counter n. Created zones are marked with fixedConvectionCoefficient -4, which
' later calls use to skip zones that were already built. Long steps run on BackgroundWorkers while
' the calling thread pumps messages, and separate finishing passes reassign and delete elements
' afterwards.
Option Strict Off
Option Explicit On

Module modBuildPCM

    ''' <summary>
    ''' The single shared building element named "PCM_BE", carrying the construction "PCM".
    ''' setupIOBuildingElements finds or creates it, and completeMissingOrientations puts it on
    ''' every filler surface it adds to a PCM zone.
    ''' </summary>
    Private PCMBE As TBD.buildingElement

    ''' <summary>
    ''' Running number used in new PCM zone and room names. DoWork seeds it with the count of zones
    ''' already in the "PCM_Zone Group", so with three there, the next zone created is PCM_Zone4.
    ''' </summary>
    Private n As Long
    ''' <summary>
    ''' Zone being built by the current create call. The create functions set it to Nothing before
    ''' they return.
    ''' </summary>
    Private PCMZone As TBD.zone
    ''' <summary>
    ''' Second zone, used only by createLinkedIEZoneTwoZones.
    ''' </summary>
    Private PCMZone2 As TBD.zone
    ''' <summary>
    ''' Scratch references to the surfaces of the PCM zone or zones being built. PCMSurface3 and
    ''' PCMSurface4 are used only when two zones are built; they form the shared central face and
    ''' both carry the central element.
    ''' </summary>
    Private PCMSurface1 As TBD.zoneSurface
    Private PCMSurface2 As TBD.zoneSurface
    Private PCMSurface3 As TBD.zoneSurface
    Private PCMSurface4 As TBD.zoneSurface
    ''' <summary>
    ''' Room of each new zone. correctFlrAreaZoneVol later reads it back as GetRoom(0), the zone's
    ''' only room.
    ''' </summary>
    Private PCMRoom As TBD.room
    Private PCMRoom2 As TBD.room
    Private pcmRSurf As TBD.RoomSurface
    ''' <summary>
    ''' Latches set once the "PCM_BE" element and the "PCM" construction have been found, so
    ''' setupIOBuildingElements searches for them only once per run. DoWork resets both before its
    ''' surface pass, and the Index fields below keep the 1-based positions where they were found.
    ''' </summary>
    Private PCMBEFound As Boolean
    Private PCMConFound As Boolean
    Private IndexpcmCon As Long
    Private IndexpcmBE As Long
    ''' <summary>
    ''' Holds the last internal condition created by DoWork.
    ''' </summary>
    Private myIC As TBD.InternalCondition
    ''' <summary>
    ''' Inner, outer and central elements created by createInnerOuterBEs during the current run,
    ''' keyed by GUID. DoWork and setupIOBuildingElements look them up through the innerBEGuid,
    ''' outerBEGuid and centralBEGuid stored on each PCM record. It is cleared at the start of each
    ''' build.
    ''' </summary>
    Private PCMIOBECollection As New Collection
    ''' <summary>
    ''' Inner, outer and central elements for the PCM being built. setupIOBuildingElements sets them
    ''' and the create functions attach them to the new surfaces, so it must run before any surface
    ''' is made.
    ''' </summary>
    Private myInnerBE As TBD.buildingElement
    Private myOuterBE As TBD.buildingElement
    Private myCentralBE As TBD.buildingElement
    ''' <summary>
    ''' Snapshots of the building's zones, internal conditions, building elements and constructions,
    ''' rebuilt by the update methods below. Zones and elements are keyed by GUID so they can be
    ''' tested or removed by GUID; conditions and constructions are keyed by their index as a
    ''' string. A snapshot does not follow later changes to the building until it is rebuilt.
    ''' </summary>
    Private myTBDZoneCollection As New Collection
    Private myTBDICCollection As New Collection
    Private myTBDBECollection As New Collection
    Private myTBDConCollection As New Collection

    Public FileNameCopy As String

    ''' <summary>
    ''' Workers are declared WithEvents so the Handles clauses below attach to each new instance
    ''' assigned to the field.
    ''' </summary>
    Private WithEvents CreateThread As System.ComponentModel.BackgroundWorker
    Private WithEvents correctTBDBEsThread As System.ComponentModel.BackgroundWorker
    Private WithEvents delUnusedTBDBEsThread As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Runs the build on a BackgroundWorker but does not return until it has finished. DoEvents
    ''' keeps the window responsive meanwhile, so user input is still processed during the build. An
    ''' exception in DoWork ends the worker and is passed to RunWorkerCompleted rather than raised
    ''' here, so the loop simply ends and the error report lists it.
    ''' </summary>
    Public Sub BuildPCMzones()
        theExplorerForm.ShowProgress("Building tbd...")
        ' A new worker is made per call; assigning it to the WithEvents field is what connects its
        ' DoWork and RunWorkerCompleted handlers.
        CreateThread = New System.ComponentModel.BackgroundWorker
        CreateThread.RunWorkerAsync()
        ' Messages are pumped on this thread, so the progress display and the completion event,
        ' which is raised back on this thread, are handled while waiting.
        Do While CreateThread.IsBusy
            System.Windows.Forms.Application.DoEvents()
        Loop
        ' Progress is hidden only after the worker has finished, so it covers the whole build.
        theExplorerForm.HideProgress()
    End Sub

    ''' <summary>
    ''' Runs the build in a fixed order. It snapshots the zone groups and any existing PCM zones,
    ''' splits each PCM construction, then creates and dresses the inner, outer and central
    ''' elements. It makes sure each PCM has its internal condition, walks every zone surface whose
    ''' element is a PCM element and inserts PCM zones, and finally adds the new zones to the PCM
    ''' group. Each step relies on snapshots refreshed just before it.
    ''' </summary>
    Private Sub CreateThread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles CreateThread.DoWork

        Dim myTBDZoneGroup As TBD.ZoneGroup
        Dim myPCMZoneCol As New Collection
        Dim myTBDZoneGroupCol As New Collection
        Dim zCnt As Long
        ' Reset per run: the zone counter is recounted from the existing group below, the element
        ' collection will hold only this run's elements, and the error list starts empty.
        n = 0
        PCMIOBECollection.Clear()
        myErrorCol.Clear()
        ' Set when a "PCM_Zone Group" already exists, so that group and its zones are reused
        ' instead of adding a new group.
        Dim myAddedZoneGroup As Boolean = False
        Dim PCMZoneGroup As Long

        'Builds tbd zone collection
        zCnt = 0
        ' GetZoneGroup returns Nothing past the last group, which ends the scan. Groups are keyed
        ' "0", "1" and so on.
        Do While Not myBuilding.GetZoneGroup(zCnt) Is Nothing
            myTBDZoneGroupCol.Add(myBuilding.GetZoneGroup(zCnt), CStr(zCnt))
            zCnt = zCnt + 1
        Loop

        'details of any existing pcm_zones
        zCnt = 0
        For Each myTBDZoneGroup In myTBDZoneGroupCol
            ' zCnt counts positions from 1 so PCMZoneGroup matches the 1-based Item lookup further
            ' down; for example, when the PCM group is the second group, PCMZoneGroup is 2.
            zCnt = zCnt + 1
            If myTBDZoneGroup.name = "PCM_Zone Group" Then
                PCMZoneGroup = zCnt
                myAddedZoneGroup = True
                ' zCnt is reused from 0 to walk this group's zones. The For loop ends right after,
                ' so the outer count is not needed again.
                zCnt = 0
                Do While Not myTBDZoneGroup.GetZone(zCnt) Is Nothing
                    myPCMZoneCol.Add(myTBDZoneGroup.GetZone(zCnt), CStr(zCnt + 1))
                    zCnt = zCnt + 1
                    ' n ends equal to the number of zones already in the PCM group.
                    n = zCnt
                Loop
                Exit For
            End If
        Next

        ' Constructions and elements are snapshot before splitting, because splitPCMconstructions
        ' finds each PCM's element in the element snapshot.
        updateTBDConCollection()

        updateTBDBECol()

        splitPCMconstructions() 'split any exposed pcm layer constructions

        ' Refreshed again so that the _Inner, _Outer and _Central constructions just added are
        ' visible to assignConsToIOBEs.
        updateTBDConCollection()

        ' Renames each PCM's element to its inner form and adds outer and central elements,
        ' filling PCMIOBECollection. PCMs whose outer element already exists are left as they are.
        createInnerOuterBEs(myTDEDoc.PCMCollection, True)

        ' Each new element receives the construction with exactly its own name; for example,
        ' element "Wall_Inner" takes construction "Wall_Inner". An element with no construction of
        ' the same name keeps what it had.
        assignConsToIOBEs(PCMIOBECollection)

        'Collects existing internal conditions based on days of the week
        Dim f As Long
        Dim myDayColll As New Collection
        Dim myDay As TBD.dayType
        ' Calendar day types are 1-based here. Every one is collected so that each new condition
        ' can be switched on for all of them.
        For f = 1 To myBuilding.GetCalendar.GetDayTypeCount
            myDay = myBuilding.GetCalendar.dayTypes(CInt(f))
            myDayColll.Add(myDay, CStr(f))
        Next

        'creates IC if needed
        updateInternalConditionsCol()
        ' Refreshed first so existing conditions are found by name and are not created twice when
        ' the build is repeated.
        Dim pcm As libTDE.tdePCM
        Dim pcmIC As Boolean
        For Each pcm In myTDEDoc.PCMCollection
            pcmIC = False
            For Each ICpcm As Object In myTBDICCollection
                ' A condition counts as the PCM's when its name is "PCM_" followed by the PCM's
                ' display name. The create functions later look it up by the same name.
                If ICpcm.name = "PCM_" & pcm.displayName Then
                    pcmIC = True
                    Exit For
                End If
            Next
            If pcmIC = False Then
                ' AddIC is given Nothing, and the new condition is then named and scheduled.
                myIC = myBuilding.AddIC(Nothing)
                With myIC
                    .name = "PCM_" & pcm.displayName
                    .description = ""
                    .includeSolarInMRT = 0
                    'adds day scheduling
                    Dim dt As Object
                    ' Enabled for every day type collected above.
                    For Each dt In myDayColll
                        .SetDayType(dt, True)
                    Next
                End With
            End If
        Next

        ' Refreshed again so the create functions can find the conditions added just now.
        updateInternalConditionsCol()

        ' Zones are snapshot before the pass, so the PCM zones added during it are not visited
        ' themselves.
        updateZonesCol()

        ' Reset so that the shared PCM_BE element and PCM construction are looked up afresh at the
        ' first creation in this run.
        PCMBEFound = False
        PCMConFound = False

        ' Placeholder fatal error keyed "noneAdded". It is removed at the end if any PCM is marked
        ' built, so it survives only when the run built nothing. It takes part in the running
        ' error count like every other entry.
        Dim myError As New clsErr
        numErrors = numErrors + 1
        myError.ErrMsg = "No PCM elements added during build!"
        myError.ErrRef = "noneAdded"
        myError.ErrType = 9
        myError.IsFatalError = True
        myErrorCol.Add(myError, myError.ErrRef)

        Dim g As Long
        Dim surfPCMFound As Boolean
        Dim PCMCol As Collection
        Dim testIE As Object
        ' testIE is typed Object, so its members are resolved at run time, which Option Strict Off
        ' allows.
        For Each testIE In myTBDZoneCollection
            PCMCol = New Collection
            g = 0
            ' Every surface of the zone is collected before any is changed, so relinking surfaces
            ' during the pass does not alter which ones are visited.
            Do While Not testIE.GetSurface(g) Is Nothing
                Dim mySurf As TBD.zoneSurface
                mySurf = testIE.GetSurface(g)
                PCMCol.Add(mySurf, CStr(g))
                g = g + 1
            Loop
            Dim PCMSurface As TBD.zoneSurface
            Dim myBE As TBD.buildingElement
            For Each PCMSurface In PCMCol
                ' A surface is handled only when its element's GUID equals a PCM's guid. The inner
                ' element keeps that GUID after being renamed, so surfaces that still carry it
                ' match.
                myBE = PCMSurface.buildingElement
                surfPCMFound = False
                Dim BEpcm As libTDE.tdePCM = Nothing
                'loop to check PCM
                For Each pcm In myTDEDoc.PCMCollection
                    If pcm.guid = myBE.GUID Then
                        surfPCMFound = True
                        BEpcm = pcm
                        Exit For
                    End If
                Next
                If surfPCMFound Then
                    Dim myBestring As String = myBE.name
                    ' Used only in messages: "Wall_Inner" is reported as "Wall".
                    If Right(myBE.name, 6) = "_Inner" Then
                        myBestring = Left(myBE.name, Len(myBE.name) - 6)
                    End If
                    ' Every branch that builds a zone then marks the PCM built and gives the
                    ' original surface the inner element; the TDE data is saved only when the flag
                    ' first changes. Branches that cannot build add a non-fatal error with their
                    ' own type code.
                    Select Case PCMSurface.type
                        Case tdeSurfaceTypes.Exposed
                            ' An exposed surface can take only one PCM position. Two positions
                            ' give error type 1, and the surface is left as it is.
                            If BEpcm.twoInsertionPoints Then   'multiple pcm insertion points
                                Dim myError1 As New clsErr
                                numErrors = numErrors + 1
                                myError1.ErrMsg = "Zone " & testIE.name & ", " & myBestring & " building element: Two phase change material positions found in an exposed surface."
                                myError1.ErrRef = numErrors
                                myError1.ErrType = 1
                                myError1.IsFatalError = False
                                myErrorCol.Add(myError1, myError1.ErrRef)
                            Else
                                ' True only when a new zone was added. It is False when the
                                ' surface has no perimeter or its zone is already a PCM zone
                                ' marked -4, and then nothing is reassigned.
                                If createExposedNullLinkIEZone(myBuilding, PCMSurface, True) = True Then 'IE
                                    If BEpcm.built = False Then
                                        BEpcm.built = True
                                        myTDEData.Save()
                                    End If
                                    ' The inner element is found by the GUID that
                                    ' createInnerOuterBEs stored on the PCM.
                                    myInnerBE = PCMIOBECollection(BEpcm.innerBEGuid)
                                    PCMSurface.buildingElement = myInnerBE
                                    ' Floor surfaces, with inclination 180, are set to reversed
                                    ' -1.
                                    If PCMSurface.inclination = 180 Then
                                        PCMSurface.reversed = -1
                                    End If
                                End If
                            End If
                        Case tdeSurfaceTypes.Ground
                            ' Ground surfaces never get a PCM zone and are reported as error type
                            ' 2.
                            Dim myError1 As New clsErr
                            numErrors = numErrors + 1
                            myError1.ErrMsg = "Zone " & testIE.name & ", " & myBestring & " building element: Phase change material found in ground building element."
                            myError1.ErrRef = numErrors
                            myError1.ErrType = 2
                            myError1.IsFatalError = False
                            myErrorCol.Add(myError1, myError1.ErrRef)
                        Case tdeSurfaceTypes.InteriorWall
                            If BEpcm.twoInsertionPoints Then   'multiple pcm insertion points
                                ' The neighbour is read before the create call, because that call
                                ' relinks PCMSurface to a new PCM surface; BPSurface keeps the
                                ' original neighbour.
                                Dim BPSurface As TBD.zoneSurface
                                BPSurface = PCMSurface.linkSurface
                                ' Two PCM positions in an interior wall: two PCM zones are placed
                                ' between the surfaces, with the central element between them.
                                If createLinkedIEZoneTwoZones(myBuilding, PCMSurface, BPSurface, True) = True Then ' IWC
                                    If BEpcm.built = False Then
                                        BEpcm.built = True
                                        myTDEData.Save()
                                    End If
                                    myInnerBE = PCMIOBECollection(BEpcm.innerBEGuid)
                                    myOuterBE = PCMIOBECollection(BEpcm.outerBEGuid)
                                    myCentralBE = PCMIOBECollection(BEpcm.centralBEGuid)
                                    ' A reversed surface takes the outer element and its neighbour
                                    ' the inner one; otherwise it is the other way round, so the
                                    ' inner side follows the surface's direction.
                                    If PCMSurface.reversed <> 0 Then
                                        PCMSurface.buildingElement = myOuterBE
                                        BPSurface.buildingElement = myInnerBE
                                    Else
                                        PCMSurface.buildingElement = myInnerBE
                                        BPSurface.buildingElement = myOuterBE
                                    End If
                                End If
                            Else
                                Dim BPSurface As TBD.zoneSurface
                                BPSurface = PCMSurface.linkSurface
                                ' One PCM position: a single PCM zone is placed between the two
                                ' linked surfaces.
                                If createLinkedIEZone(myBuilding, PCMSurface, BPSurface, True) = True Then ' IWC
                                    If BEpcm.built = False Then
                                        BEpcm.built = True
                                        myTDEData.Save()
                                    End If
                                    myInnerBE = PCMIOBECollection(BEpcm.innerBEGuid)
                                    myOuterBE = PCMIOBECollection(BEpcm.outerBEGuid)
                                    If PCMSurface.reversed <> 0 Then
                                        PCMSurface.buildingElement = myOuterBE
                                        BPSurface.buildingElement = myInnerBE
                                    Else
                                        PCMSurface.buildingElement = myInnerBE
                                        BPSurface.buildingElement = myOuterBE
                                    End If
                                End If
                            End If
                        ' Interior floors are handled exactly like interior walls.
                        Case tdeSurfaceTypes.InteriorFloor
                            If BEpcm.twoInsertionPoints Then   'multiple pcm insertion points
                                Dim BPSurface As TBD.zoneSurface
                                BPSurface = PCMSurface.linkSurface
                                If createLinkedIEZoneTwoZones(myBuilding, PCMSurface, BPSurface, True) = True Then ' IFC
                                    If BEpcm.built = False Then
                                        BEpcm.built = True
                                        myTDEData.Save()
                                    End If
                                    myInnerBE = PCMIOBECollection(BEpcm.innerBEGuid)
                                    myOuterBE = PCMIOBECollection(BEpcm.outerBEGuid)
                                    myCentralBE = PCMIOBECollection(BEpcm.centralBEGuid)
                                    If PCMSurface.reversed <> 0 Then
                                        PCMSurface.buildingElement = myOuterBE
                                        BPSurface.buildingElement = myInnerBE
                                    Else
                                        PCMSurface.buildingElement = myInnerBE
                                        BPSurface.buildingElement = myOuterBE
                                    End If
                                End If
                            Else
                                Dim BPSurface As TBD.zoneSurface
                                BPSurface = PCMSurface.linkSurface
                                If createLinkedIEZone(myBuilding, PCMSurface, BPSurface, True) = True Then ' IFC
                                    If BEpcm.built = False Then
                                        BEpcm.built = True
                                        myTDEData.Save()
                                    End If
                                    myInnerBE = PCMIOBECollection(BEpcm.innerBEGuid)
                                    myOuterBE = PCMIOBECollection(BEpcm.outerBEGuid)
                                    If PCMSurface.reversed <> 0 Then
                                        PCMSurface.buildingElement = myOuterBE
                                        BPSurface.buildingElement = myInnerBE
                                    Else
                                        PCMSurface.buildingElement = myInnerBE
                                        BPSurface.buildingElement = myOuterBE
                                    End If
                                End If
                            End If
                        Case tdeSurfaceTypes.Null
                            ' Null links with two positions are not built and are reported as
                            ' error type 3.
                            If BEpcm.twoInsertionPoints Then   'multiple pcm insertion points, a null stercomb door perhaps.
                                Dim myError1 As New clsErr
                                numErrors = numErrors + 1
                                myError1.ErrMsg = "Zone " & testIE.name & ", " & myBestring & " building element: Two phase change material positions found in a null link surface."
                                myError1.ErrRef = numErrors
                                myError1.ErrType = 3
                                myError1.IsFatalError = False
                                myErrorCol.Add(myError1, myError1.ErrRef)
                            Else
                                ' Built like an exposed surface, with one zone behind the link.
                                If createExposedNullLinkIEZone(myBuilding, PCMSurface, True) = True Then
                                    If BEpcm.built = False Then
                                        BEpcm.built = True
                                        myTDEData.Save()
                                    End If
                                    myInnerBE = PCMIOBECollection(BEpcm.innerBEGuid)
                                    PCMSurface.buildingElement = myInnerBE
                                    If PCMSurface.inclination = 180 Then
                                        PCMSurface.reversed = -1
                                    End If
                                End If
                                ' This warning, type 4, is added for every one-position null link
                                ' surface, whether or not a zone was built.
                                Dim myError1 As New clsErr
                                numErrors = numErrors + 1
                                myError1.ErrMsg = "Zone " & testIE.name & ", " & myBestring & " building element: Phase change material found in adiabatic link. Ensure the construction is the same both sides of the PCM layer."
                                myError1.ErrRef = numErrors
                                myError1.ErrType = 4
                                myError1.IsFatalError = False
                                myErrorCol.Add(myError1, myError1.ErrRef)
                            End If
                        Case Else
                            ' Any other surface type gets error type 5 and is left unchanged.
                            Dim myError1 As New clsErr
                            numErrors = numErrors + 1
                            myError1.ErrMsg = "Zone " & testIE.name & ", " & myBestring & " building element: Could not create PCM zone for this building " & "element instance."
                            myError1.ErrRef = numErrors
                            myError1.ErrType = 5
                            myError1.IsFatalError = False
                            myErrorCol.Add(myError1, myError1.ErrRef)
                    End Select
                End If
            Next
        Next

        ' Refreshed so the zones created above are included.
        updateZonesCol()

        ' Reuses the existing PCM group by its 1-based position, or adds one named "PCM_Zone
        ' Group".
        If myAddedZoneGroup Then
            myTBDZoneGroup = myTBDZoneGroupCol.Item(PCMZoneGroup)
        Else
            myTBDZoneGroup = myBuilding.AddZoneGroup
            myTBDZoneGroup.name = "PCM_Zone Group"
        End If

        For Each testIE In myTBDZoneCollection
            ' Zones are picked by a name beginning "PCM_Zone". A zone already in the group with
            ' the same name and GUID is not inserted again.
            If Left(testIE.name, 8) = "PCM_Zone" Then
                Dim foundy As Boolean = False
                For Each myz As Object In myPCMZoneCol
                    If testIE.name = myz.name Then
                        If testIE.GUID = myz.GUID Then
                            foundy = True
                        End If
                    End If
                Next
                If foundy = False Then
                    myTBDZoneGroup.InsertZone(testIE)
                    ' Also added to the list, keyed by GUID, so it counts as present for any later
                    ' zone in this loop.
                    myPCMZoneCol.Add(testIE, testIE.guid)
                End If
            End If
        Next


        ' The header line is put in front of the description, separated by a line break, unless
        ' the description's first 47 characters already equal it.
        If Left(myBuilding.description, 47) <> "TBD output from " & UtilityName & "." Then
            myBuilding.description = "TBD output from " & UtilityName & "." & vbCrLf & myBuilding.description
        End If

        ' built is stored in the TDE data, so a PCM built in an earlier run also clears the
        ' placeholder.
        For Each pcm In myTDEDoc.PCMCollection
            If pcm.built = True Then
                ' Removed by its key, and the count is lowered to match.
                myErrorCol.Remove("noneAdded")
                numErrors = numErrors - 1
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' An exception that ended the build is listed in the error report as a fatal error.
    ''' </summary>
    Private Sub CreateThread_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CreateThread.RunWorkerCompleted
        If Not e.Error Is Nothing Then
            Dim myError As New clsErr
            numErrors = numErrors + 1
            myError.ErrMsg = "Build failed: " & e.Error.Message
            myError.ErrRef = numErrors
            myError.ErrType = 9
            myError.IsFatalError = True
            myErrorCol.Add(myError, myError.ErrRef)
        End If
    End Sub


    ''' <summary>
    ''' Inserts one PCM zone behind surface S1, which is an exposed or null-link surface. The new
    ''' zone gets a copy of S1 that keeps S1's type and direction and carries the outer element. It
    ''' also gets an opposite-facing interior floor linked to S1 that carries the inner element, and
    ''' S1 itself becomes an interior floor linked to that surface. Returns True only when the zone
    ''' is added; it returns False when S1's first room surface has no perimeter, when Phasechange
    ''' is False, or when S1's zone is already marked -4.
    ''' </summary>
    Public Function createExposedNullLinkIEZone(ByVal myBuilding As TBD.Building, ByVal S1 As TBD.zoneSurface, ByVal Phasechange As Boolean) As Boolean

        Dim myIEzone As TBD.zone
        Dim myIEbe As TBD.buildingElement

        ' The first room surface's perimeter is both the precondition and the outline copied into
        ' each new room surface.
        Dim myPerimeter As TBD.Perimeter = S1.GetRoomSurface(0).GetPerimeter
        Dim myAltitude As Double
        Dim myPolygon As TBD.Polygon

        Dim myConstruction As TBD.InternalCondition = Nothing
        Dim desc As String
        Dim x As Single
        Dim y As Single
        Dim z As Single
        Dim l As Long

        If myPerimeter Is Nothing Then
            createExposedNullLinkIEZone = False
            Exit Function
        Else
            'set parameters here
            myIEzone = S1.zone 'link PC zone
            myIEbe = S1.buildingElement
            ' The result stays False unless a zone is actually created below.
            createExposedNullLinkIEZone = False

            'does PCM tasVBUsers.surface new?
            If Phasechange = True Then
                Dim mypcmlayer As libTDE.tdePCM = Nothing

                ' The PCM record for S1's element. Its display name selects the condition and its
                ' spaceHeight1 sets the zone volume.
                For Each pcm In myTDEDoc.PCMCollection
                    If pcm.guid = myIEbe.GUID Then
                        mypcmlayer = pcm
                        Exit For
                    End If
                Next

                'set up pcm's IC
                For Each myICx As Object In myTBDICCollection
                    If myICx.name = "PCM_" & mypcmlayer.displayName Then
                        myConstruction = myICx
                    End If
                Next

                ' Zones marked -4 are PCM zones. Skipping them keeps a PCM zone's own surfaces
                ' from getting another PCM zone on a repeated build.
                If myIEzone.fixedConvectionCoefficient <> -4 Then
                    ' Must come before the surfaces are made: it loads myInnerBE and myOuterBE for
                    ' this PCM and readies PCMBE for completeMissingOrientations.
                    setupIOBuildingElements(myIEbe.GUID, True)

                    ' Incremented first, so with n = 0 this zone is PCM_Zone1.
                    n = n + 1
                    PCMZone = myBuilding.AddZone
                    createExposedNullLinkIEZone = True
                    With PCMZone
                        ' Each colour channel is 0 to 254, from RandomNum.
                        .colour = RGB(RandomNum, RandomNum, RandomNum)
                        desc = .GUID
                        .GUID = desc
                        .description = "PCM_Zone" & n
                        .external = 0
                        ' Floor area and volume start at zero; correctFlrAreaZoneVol sets them
                        ' once the surfaces exist.
                        .floorArea = 0.0#
                        .length = 1.0#
                        .name = "PCM_Zone" & n
                        .volume = 0.0#
                        .daylightFactor = 0
                        ' -4 marks the zone as a PCM zone. This module, CanRestore and the
                        ' finishing passes all test for it.
                        .fixedConvectionCoefficient = -4
                        .output = 0
                        'done
                    End With

                    ' One room per zone; correctFlrAreaZoneVol reads it back as GetRoom(0).
                    PCMRoom = PCMZone.AddRoom
                    With PCMRoom
                        .name = "PCM_Room" & n
                        .description = ""
                        .floorArea = 0.0#
                        .volume = 0.0#
                        'done
                    End With

                    Try
                        ' A failure here is fatal. It records error type 6, releases the building
                        ' and document references, forces a collection and calls ShutDown.
                        PCMZone.AssignIC(myConstruction, True)
                    Catch caught As Exception
                        Trace.WriteLine("Internal condition not validated")
                        Dim myError As New clsErr
                        numErrors = numErrors + 1
                        myError.ErrMsg = myIEbe.name & " building element: PCM internal condition not validated."
                        myError.ErrRef = numErrors
                        myError.ErrType = 6
                        myError.IsFatalError = True
                        myErrorCol.Add(myError, myError.ErrRef)
                        myTBDDoc = Nothing
                        myBuilding = Nothing
                        myTDEData = Nothing
                        myTDEDoc = Nothing
                        GC.Collect()
                        ShutDown()
                    End Try

                    ' A copy of S1 with the same geometry, direction and type, carrying the outer
                    ' element.
                    PCMSurface1 = PCMZone.AddSurface
                    With PCMSurface1
                        .zone = PCMZone
                        .altitude = S1.altitude
                        .altitudeRange = S1.altitudeRange
                        .area = S1.area
                        .inclination = S1.inclination
                        .orientation = S1.orientation
                        .planHydraulicDiameter = S1.planHydraulicDiameter
                        .reversed = S1.reversed
                        .type = S1.type
                    End With
                    PCMSurface1.buildingElement = myOuterBE

                    ' S1's outline is copied point by point. GetPoint returns Nothing after the
                    ' last point, which ends the loop.
                    myPerimeter = S1.GetRoomSurface(0).GetPerimeter
                    pcmRSurf = PCMRoom.AddSurface
                    With pcmRSurf
                        .zoneSurface = PCMSurface1
                        .area = PCMSurface1.area
                        l = 0
                        .CreatePerimeter()
                        myPolygon = pcmRSurf.GetPerimeter.CreateFace()
                        Do While Not myPerimeter.GetFace.GetPoint(l) Is Nothing
                            Dim tasVBUserspoint As TBD.TasPoint
                            tasVBUserspoint = myPerimeter.GetFace.GetPoint(l)
                            x = tasVBUserspoint.x
                            y = tasVBUserspoint.y
                            z = tasVBUserspoint.z
                            myPolygon.AddCoordinate(x, y, z)
                            l = l + 1
                        Loop
                    End With

                    ' A mirror of S1 facing back into it: inclination becomes 180 minus S1's and
                    ' orientation turns 180 degrees. A wall at inclination 90 and orientation 200
                    ' gives 90 and 20, and a roof at inclination 0 gives a floor at 180.
                    PCMSurface2 = PCMZone.AddSurface
                    With PCMSurface2
                        .zone = PCMZone
                        .altitude = S1.altitude
                        .altitudeRange = S1.altitudeRange
                        .area = S1.area
                        .inclination = 180 - S1.inclination
                        ' Mod 360 keeps the turned orientation below 360: 200 + 180 = 380 gives
                        ' 20.
                        .orientation = CDec(S1.orientation + 180) Mod 360
                        .planHydraulicDiameter = S1.planHydraulicDiameter
                        ' Floors keep S1's reversed value. Otherwise it is inverted with Not,
                        ' which on numbers turns 0 into -1 and -1 into 0.
                        If S1.inclination = 180 Then
                            .reversed = S1.reversed
                        Else
                            .reversed = Not S1.reversed
                        End If
                        .type = tdeSurfaceTypes.InteriorFloor
                    End With
                    ' S1 and the new surface are linked both ways and S1 becomes an interior
                    ' floor, so S1 now faces the PCM zone instead of its former exterior or null
                    ' link.
                    PCMSurface2.linkSurface = S1
                    S1.type = tdeSurfaceTypes.InteriorFloor
                    S1.linkSurface = PCMSurface2
                    PCMSurface2.buildingElement = myInnerBE

                    myPerimeter = S1.GetRoomSurface(0).GetPerimeter
                    pcmRSurf = PCMRoom.AddSurface
                    With pcmRSurf
                        .zoneSurface = PCMSurface2
                        .area = PCMSurface2.area
                        l = 0
                        .CreatePerimeter()
                        myPolygon = pcmRSurf.GetPerimeter.CreateFace()
                        Do While Not myPerimeter.GetFace.GetPoint(l) Is Nothing
                            Dim tasVBUserspoint As TBD.TasPoint
                            tasVBUserspoint = myPerimeter.GetFace.GetPoint(l)
                            x = tasVBUserspoint.x
                            y = tasVBUserspoint.y
                            z = tasVBUserspoint.z
                            myPolygon.AddCoordinate(x, y, z)
                            l = l + 1
                        Loop
                    End With

                    ' Filler surfaces are placed at S1's altitude, and their size is scaled from
                    ' S1's area.
                    myAltitude = S1.altitude

                    completeMissingOrientations(PCMZone, myAltitude, True, PCMRoom, S1.area)

                    ' Floor area and volume are set last, after every floor surface, fillers
                    ' included, exists.
                    correctFlrAreaZoneVol(PCMZone, mypcmlayer)

                End If
                ' Only the module reference is cleared; the zone stays in the building.
                PCMZone = Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' Places one PCM zone between the linked surfaces S1 and S2, replacing their direct link with
    ''' two links: S2 to a copy of S1, and S1 to a copy of S2. Each copy is an interior floor inside
    ''' the new zone. Both surfaces need a perimeter on their first room surface, and neither zone
    ''' may already be a PCM zone; otherwise False is returned and nothing is changed.
    ''' </summary>
    Public Function createLinkedIEZone(ByVal myBuilding As TBD.Building, ByVal S1 As TBD.zoneSurface, ByVal S2 As TBD.zoneSurface, ByVal Phasechange As Boolean) As Boolean

        Dim myIEzone As TBD.zone
        Dim myIEbe As TBD.buildingElement

        Dim myPerimeter As TBD.Perimeter = S1.GetRoomSurface(0).GetPerimeter
        Dim myAltitude As Double
        Dim myPolygon As TBD.Polygon

        Dim myConstruction As TBD.InternalCondition = Nothing
        Dim desc As String
        Dim x As Single
        Dim y As Single
        Dim z As Single
        Dim l As Long

        If myPerimeter Is Nothing Then
            createLinkedIEZone = False
            Exit Function
        Else
            ' S2's perimeter is checked too; myPerimeter is read again for each outline below.
            myPerimeter = S2.GetRoomSurface(0).GetPerimeter
            If myPerimeter Is Nothing Then
                createLinkedIEZone = False
                Exit Function
            Else
                'set parameters here
                myIEzone = S1.zone 'link PC zone
                Dim myIEzone2 As TBD.zone = S2.zone 'adjacent zone
                createLinkedIEZone = False
                myIEbe = S1.buildingElement

                'does PCM tasVBUsers.surface new?
                If Phasechange = True Then
                    Dim mypcmlayer As libTDE.tdePCM = Nothing

                    For Each pcm In myTDEDoc.PCMCollection
                        If pcm.guid = myIEbe.GUID Then
                            mypcmlayer = pcm
                            Exit For
                        End If
                    Next

                    'set up pcm's IC
                    For Each myICx As Object In myTBDICCollection
                        If myICx.name = "PCM_" & mypcmlayer.displayName Then
                            myConstruction = myICx
                        End If
                    Next

                    ' Both sides are checked, so a pair already split by an earlier build is not
                    ' split again.
                    If myIEzone.fixedConvectionCoefficient <> -4 AndAlso myIEzone2.fixedConvectionCoefficient <> -4 Then

                        setupIOBuildingElements(myIEbe.GUID, True)

                        n = n + 1
                        PCMZone = myBuilding.AddZone
                        createLinkedIEZone = True
                        With PCMZone
                            .colour = RGB(RandomNum, RandomNum, RandomNum)
                            desc = .GUID
                            .GUID = desc
                            .description = "PCM_Zone" & n
                            .external = 0
                            .floorArea = 0.0#
                            .length = 1.0#
                            .name = "PCM_Zone" & n
                            .volume = 0.0#
                            .daylightFactor = 0
                            .fixedConvectionCoefficient = -4
                            .output = 0
                            'done
                        End With

                        PCMRoom = PCMZone.AddRoom
                        With PCMRoom
                            .name = "PCM_Room" & n
                            .description = ""
                            .floorArea = 0.0#
                            .volume = 0.0#
                            'done
                        End With

                        ' Failure to assign the condition is handled as fatal, as in
                        ' createExposedNullLinkIEZone.
                        Try
                            PCMZone.AssignIC(myConstruction, True)
                        Catch caught As Exception
                            Trace.WriteLine("Internal condition not validated")
                            Dim myError As New clsErr
                            numErrors = numErrors + 1
                            myError.ErrMsg = myIEbe.name & " building element: PCM internal condition not validated."
                            myError.ErrRef = numErrors
                            myError.ErrType = 6
                            myError.IsFatalError = True
                            myErrorCol.Add(myError, myError.ErrRef)
                            myTBDDoc = Nothing
                            myBuilding = Nothing
                            myTDEData = Nothing
                            myTDEDoc = Nothing
                            GC.Collect()
                            ShutDown()
                        End Try

                        ' PCMSurface1 has S1's geometry but faces S2. Its element depends on S2:
                        ' outer when S2 is reversed, inner otherwise.
                        PCMSurface1 = PCMZone.AddSurface
                        With PCMSurface1
                            .zone = PCMZone
                            .altitude = S1.altitude
                            .altitudeRange = S1.altitudeRange
                            .area = S1.area
                            .inclination = S1.inclination
                            .orientation = S1.orientation
                            .planHydraulicDiameter = S1.planHydraulicDiameter
                            .reversed = S1.reversed
                            .type = tdeSurfaceTypes.InteriorFloor
                        End With
                        PCMSurface1.linkSurface = S2
                        S2.type = tdeSurfaceTypes.InteriorFloor
                        S2.linkSurface = PCMSurface1
                        If S2.reversed <> 0 Then
                            PCMSurface1.buildingElement = myOuterBE
                        Else
                            PCMSurface1.buildingElement = myInnerBE
                        End If

                        ' PCMSurface1's outline comes from S1, and PCMSurface2's outline from S2.
                        myPerimeter = S1.GetRoomSurface(0).GetPerimeter
                        pcmRSurf = PCMRoom.AddSurface
                        With pcmRSurf
                            .zoneSurface = PCMSurface1
                            .area = PCMSurface1.area
                            l = 0
                            .CreatePerimeter()
                            myPolygon = pcmRSurf.GetPerimeter.CreateFace()
                            Do While Not myPerimeter.GetFace.GetPoint(l) Is Nothing
                                Dim tasVBUserspoint As TBD.TasPoint
                                tasVBUserspoint = myPerimeter.GetFace.GetPoint(l)
                                x = tasVBUserspoint.x
                                y = tasVBUserspoint.y
                                z = tasVBUserspoint.z
                                myPolygon.AddCoordinate(x, y, z)
                                l = l + 1
                            Loop
                        End With

                        ' PCMSurface2 has S2's geometry and faces S1; it takes outer when S1 is
                        ' reversed.
                        PCMSurface2 = PCMZone.AddSurface
                        With PCMSurface2
                            .zone = PCMZone
                            .altitude = S2.altitude
                            .altitudeRange = S2.altitudeRange
                            .area = S2.area
                            .inclination = S2.inclination
                            .orientation = S2.orientation
                            .planHydraulicDiameter = S2.planHydraulicDiameter
                            .reversed = S2.reversed
                            .type = tdeSurfaceTypes.InteriorFloor
                        End With
                        PCMSurface2.linkSurface = S1
                        S1.type = tdeSurfaceTypes.InteriorFloor
                        S1.linkSurface = PCMSurface2
                        If S1.reversed <> 0 Then
                            PCMSurface2.buildingElement = myOuterBE
                        Else
                            PCMSurface2.buildingElement = myInnerBE
                        End If

                        myPerimeter = S2.GetRoomSurface(0).GetPerimeter
                        pcmRSurf = PCMRoom.AddSurface
                        With pcmRSurf
                            .zoneSurface = PCMSurface2
                            .area = PCMSurface2.area
                            l = 0
                            .CreatePerimeter()
                            myPolygon = pcmRSurf.GetPerimeter.CreateFace()
                            Do While Not myPerimeter.GetFace.GetPoint(l) Is Nothing
                                Dim tasVBUserspoint As TBD.TasPoint
                                tasVBUserspoint = myPerimeter.GetFace.GetPoint(l)
                                x = tasVBUserspoint.x
                                y = tasVBUserspoint.y
                                z = tasVBUserspoint.z
                                myPolygon.AddCoordinate(x, y, z)
                                l = l + 1
                            Loop
                        End With

                        ' The lower altitude of the two is used for the fillers: 3.0 and 2.5 give
                        ' 2.5.
                        If S1.altitude <= S2.altitude Then
                            myAltitude = S1.altitude
                        Else
                            myAltitude = S2.altitude
                        End If

                        ' Filler area is scaled from S1's area only.
                        completeMissingOrientations(PCMZone, myAltitude, True, PCMRoom, S1.area)

                        correctFlrAreaZoneVol(PCMZone, mypcmlayer)

                    End If
                    PCMZone = Nothing
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Places two PCM zones between S1 and S2 for a PCM with two positions. The chain becomes S1,
    ''' then PCMSurface2 in the first zone, then PCMSurface3 in the first zone linked to PCMSurface4
    ''' in the second zone (both with the central element), then PCMSurface1 in the second zone,
    ''' linked to S2. The same perimeter and PCM-zone checks as in createLinkedIEZone decide whether
    ''' anything is built.
    ''' </summary>
    Public Function createLinkedIEZoneTwoZones(ByVal myBuilding As TBD.Building, ByVal S1 As TBD.zoneSurface, ByVal S2 As TBD.zoneSurface, ByVal Phasechange As Boolean) As Boolean

        Dim myIEzone As TBD.zone
        Dim myIEbe As TBD.buildingElement

        Dim myPerimeter As TBD.Perimeter = S1.GetRoomSurface(0).GetPerimeter
        Dim myAltitude As Double
        Dim myPolygon As TBD.Polygon

        Dim myConstruction As TBD.InternalCondition = Nothing
        Dim desc As String
        Dim x As Single
        Dim y As Single
        Dim z As Single
        Dim l As Long

        If myPerimeter Is Nothing Then
            createLinkedIEZoneTwoZones = False
            Exit Function
        Else
            myPerimeter = S2.GetRoomSurface(0).GetPerimeter
            If myPerimeter Is Nothing Then
                createLinkedIEZoneTwoZones = False
                Exit Function
            Else
                'set parameters here
                myIEzone = S1.zone 'link PC zone
                Dim myIEzone2 As TBD.zone = S2.zone 'adjacent zone
                createLinkedIEZoneTwoZones = False
                myIEbe = S1.buildingElement

                'does PCM tasVBUsers.surface new?
                If Phasechange = True Then
                    Dim mypcmlayer As libTDE.tdePCM = Nothing

                    For Each pcm In myTDEDoc.PCMCollection
                        If pcm.guid = myIEbe.GUID Then
                            mypcmlayer = pcm
                            Exit For
                        End If
                    Next

                    'setup pcm's IC
                    For Each myICx As Object In myTBDICCollection
                        If myICx.name = "PCM_" & mypcmlayer.displayName Then
                            myConstruction = myICx
                        End If
                    Next

                    If myIEzone.fixedConvectionCoefficient <> -4 AndAlso myIEzone2.fixedConvectionCoefficient <> -4 Then

                        setupIOBuildingElements(myIEbe.GUID, True)

                        'set up pcm zones
                        n = n + 1
                        PCMZone = myBuilding.AddZone
                        ' The result is True as soon as the first zone is added.
                        createLinkedIEZoneTwoZones = True
                        With PCMZone
                            .colour = RGB(RandomNum, RandomNum, RandomNum)
                            desc = .GUID
                            .GUID = desc
                            .description = "PCM_Zone" & n
                            .external = 0
                            .floorArea = 0.0#
                            .length = 1.0#
                            .name = "PCM_Zone" & n
                            .volume = 0.0#
                            .daylightFactor = 0
                            .fixedConvectionCoefficient = -4
                            .output = 0
                            'done
                        End With

                        PCMRoom = PCMZone.AddRoom
                        With PCMRoom
                            .name = "PCM_Room" & n
                            .description = ""
                            .floorArea = 0.0#
                            .volume = 0.0#
                            'done
                        End With

                        Try
                            PCMZone.AssignIC(myConstruction, True)
                        Catch caught As Exception
                            Trace.WriteLine("Internal condition not validated")
                            Dim myError As New clsErr
                            numErrors = numErrors + 1
                            myError.ErrMsg = myIEbe.name & " building element: PCM internal condition not validated."
                            myError.ErrRef = numErrors
                            myError.ErrType = 6
                            myError.IsFatalError = True
                            myErrorCol.Add(myError, myError.ErrRef)
                            myTBDDoc = Nothing
                            myBuilding = Nothing
                            myTDEData = Nothing
                            myTDEDoc = Nothing
                            GC.Collect()
                            ShutDown()
                        End Try

                        ' A second number is taken, so with n = 4 before the call the zones are
                        ' PCM_Zone5 and PCM_Zone6.
                        n = n + 1
                        PCMZone2 = myBuilding.AddZone
                        With PCMZone2
                            .colour = RGB(RandomNum, RandomNum, RandomNum)
                            desc = .GUID
                            .GUID = desc
                            .description = "PCM_Zone" & n
                            .external = 0
                            .floorArea = 0.0#
                            .length = 1.0#
                            .name = "PCM_Zone" & n
                            .volume = 0.0#
                            .daylightFactor = 0
                            .fixedConvectionCoefficient = -4
                            .output = 0
                            'done
                        End With

                        PCMRoom2 = PCMZone2.AddRoom
                        With PCMRoom2
                            .name = "PCM_Room" & n
                            .description = ""
                            .floorArea = 0.0#
                            .volume = 0.0#
                            'done
                        End With

                        ' Both zones are given the same condition.
                        Try
                            PCMZone2.AssignIC(myConstruction, True)
                        Catch caught As Exception
                            Trace.WriteLine("Internal condition not validated")
                            Dim myError As New clsErr
                            numErrors = numErrors + 1
                            myError.ErrMsg = myIEbe.name & " building element: PCM internal condition not validated."
                            myError.ErrRef = numErrors
                            myError.ErrType = 6
                            myError.IsFatalError = True
                            myErrorCol.Add(myError, myError.ErrRef)
                            myTBDDoc = Nothing
                            myBuilding = Nothing
                            myTDEData = Nothing
                            myTDEDoc = Nothing
                            GC.Collect()
                            ShutDown()
                        End Try

                        ' Faces S2 and carries the outer or inner element as S2's reversed value
                        ' decides, as in createLinkedIEZone.
                        PCMSurface1 = PCMZone2.AddSurface 'first phase change layer surface, in newly created pcm zone 2
                        With PCMSurface1
                            .zone = PCMZone2
                            .altitude = S1.altitude
                            .altitudeRange = S1.altitudeRange
                            .area = S1.area
                            .inclination = S1.inclination
                            .orientation = S1.orientation
                            .planHydraulicDiameter = S1.planHydraulicDiameter
                            .reversed = S1.reversed
                            .type = tdeSurfaceTypes.InteriorFloor
                        End With
                        PCMSurface1.linkSurface = S2
                        S2.type = tdeSurfaceTypes.InteriorFloor
                        S2.linkSurface = PCMSurface1
                        If S2.reversed <> 0 Then
                            PCMSurface1.buildingElement = myOuterBE
                        Else
                            PCMSurface1.buildingElement = myInnerBE
                        End If

                        myPerimeter = S1.GetRoomSurface(0).GetPerimeter
                        pcmRSurf = PCMRoom2.AddSurface
                        With pcmRSurf
                            .zoneSurface = PCMSurface1
                            .area = PCMSurface1.area
                            l = 0
                            .CreatePerimeter()
                            myPolygon = pcmRSurf.GetPerimeter.CreateFace()
                            Do While Not myPerimeter.GetFace.GetPoint(l) Is Nothing
                                Dim tasVBUserspoint As TBD.TasPoint
                                tasVBUserspoint = myPerimeter.GetFace.GetPoint(l)
                                x = tasVBUserspoint.x
                                y = tasVBUserspoint.y
                                z = tasVBUserspoint.z
                                myPolygon.AddCoordinate(x, y, z)
                                l = l + 1
                            Loop
                        End With

                        ' Takes S1's geometry but links to no original surface. It becomes the
                        ' first zone's side of the central face between the two zones.
                        PCMSurface3 = PCMZone.AddSurface 'creates a third pcm layer surface, in pcm zone 1
                        With PCMSurface3
                            .zone = PCMZone
                            .altitude = S1.altitude
                            .altitudeRange = S1.altitudeRange
                            .area = S1.area
                            .inclination = S1.inclination
                            .orientation = S1.orientation
                            .planHydraulicDiameter = S1.planHydraulicDiameter
                            .reversed = S1.reversed
                            .type = tdeSurfaceTypes.InteriorFloor
                        End With
                        PCMSurface3.buildingElement = myCentralBE

                        myPerimeter = S1.GetRoomSurface(0).GetPerimeter
                        pcmRSurf = PCMRoom.AddSurface
                        With pcmRSurf
                            .zoneSurface = PCMSurface3
                            .area = PCMSurface3.area
                            l = 0
                            .CreatePerimeter()
                            myPolygon = pcmRSurf.GetPerimeter.CreateFace()
                            Do While Not myPerimeter.GetFace.GetPoint(l) Is Nothing
                                Dim tasVBUserspoint As TBD.TasPoint
                                tasVBUserspoint = myPerimeter.GetFace.GetPoint(l)
                                x = tasVBUserspoint.x
                                y = tasVBUserspoint.y
                                z = tasVBUserspoint.z
                                myPolygon.AddCoordinate(x, y, z)
                                l = l + 1
                            Loop
                        End With

                        PCMSurface2 = PCMZone.AddSurface
                        With PCMSurface2
                            .zone = PCMZone
                            .altitude = S2.altitude
                            .altitudeRange = S2.altitudeRange
                            .area = S2.area
                            .inclination = S2.inclination
                            .orientation = S2.orientation
                            .planHydraulicDiameter = S2.planHydraulicDiameter
                            .reversed = S2.reversed
                            .type = tdeSurfaceTypes.InteriorFloor
                        End With
                        PCMSurface2.linkSurface = S1
                        S1.type = tdeSurfaceTypes.InteriorFloor
                        S1.linkSurface = PCMSurface2
                        If S1.reversed <> 0 Then
                            PCMSurface2.buildingElement = myOuterBE
                        Else
                            PCMSurface2.buildingElement = myInnerBE
                        End If

                        myPerimeter = S2.GetRoomSurface(0).GetPerimeter
                        pcmRSurf = PCMRoom.AddSurface
                        With pcmRSurf
                            .zoneSurface = PCMSurface2
                            .area = PCMSurface2.area
                            l = 0
                            .CreatePerimeter()
                            myPolygon = pcmRSurf.GetPerimeter.CreateFace()
                            Do While Not myPerimeter.GetFace.GetPoint(l) Is Nothing
                                Dim tasVBUserspoint As TBD.TasPoint
                                tasVBUserspoint = myPerimeter.GetFace.GetPoint(l)
                                x = tasVBUserspoint.x
                                y = tasVBUserspoint.y
                                z = tasVBUserspoint.z
                                myPolygon.AddCoordinate(x, y, z)
                                l = l + 1
                            Loop
                        End With

                        ' Takes S2's geometry and is linked both ways with PCMSurface3, so the two
                        ' PCM zones meet at the central element.
                        PCMSurface4 = PCMZone2.AddSurface 'creates a fourth pcm layer surface, in pcm zone 2
                        With PCMSurface4
                            .zone = PCMZone2
                            .altitude = S2.altitude
                            .altitudeRange = S2.altitudeRange
                            .area = S2.area
                            .inclination = S2.inclination
                            .orientation = S2.orientation
                            .planHydraulicDiameter = S2.planHydraulicDiameter
                            .reversed = S2.reversed
                            .type = tdeSurfaceTypes.InteriorFloor
                        End With
                        PCMSurface4.linkSurface = PCMSurface3
                        PCMSurface3.type = tdeSurfaceTypes.InteriorFloor
                        PCMSurface3.linkSurface = PCMSurface4
                        PCMSurface4.buildingElement = myCentralBE

                        myPerimeter = S2.GetRoomSurface(0).GetPerimeter
                        pcmRSurf = PCMRoom2.AddSurface
                        With pcmRSurf
                            .zoneSurface = PCMSurface4
                            .area = PCMSurface4.area
                            l = 0
                            .CreatePerimeter()
                            myPolygon = pcmRSurf.GetPerimeter.CreateFace()
                            Do While Not myPerimeter.GetFace.GetPoint(l) Is Nothing
                                Dim tasVBUserspoint As TBD.TasPoint
                                tasVBUserspoint = myPerimeter.GetFace.GetPoint(l)
                                x = tasVBUserspoint.x
                                y = tasVBUserspoint.y
                                z = tasVBUserspoint.z
                                myPolygon.AddCoordinate(x, y, z)
                                l = l + 1
                            Loop
                        End With

                        If S1.altitude <= S2.altitude Then
                            myAltitude = S1.altitude
                        Else
                            myAltitude = S2.altitude
                        End If

                        ' Both zones get fillers at the same altitude, scaled from S1's area.
                        completeMissingOrientations(PCMZone, myAltitude, True, PCMRoom, S1.area)

                        completeMissingOrientations(PCMZone2, myAltitude, True, PCMRoom2, S1.area)

                        correctFlrAreaZoneVol(PCMZone, mypcmlayer)
                        correctFlrAreaZoneVol(PCMZone2, mypcmlayer)

                    End If
                    ' Only PCMZone is cleared; PCMZone2 keeps the last second zone.
                    PCMZone = Nothing
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' For the PCM whose guid is BEGuid, loads the module's inner, outer and, with two positions,
    ''' central element from PCMIOBECollection. It then makes sure the shared "PCM_BE" element
    ''' exists with the "PCM" construction. Nothing happens when PhaseChange is False, and when the
    ''' PCM's elements are not in PCMIOBECollection the three fields keep their previous values.
    ''' </summary>
    Public Sub setupIOBuildingElements(ByVal BEGuid As String, ByVal PhaseChange As Boolean)

        Dim l As Long
        Dim conding As TBD.Construction
        Dim conRef As Collection = New Collection

        'creates inner, outer and if needed central buildling elements, changes construction to pcm_ and deals with materials.
        If PhaseChange Then
            For Each pcm In myTDEDoc.PCMCollection
                If BEGuid = pcm.guid Then
                    For Each BE As TBD.buildingElement In PCMIOBECollection
                        If BE.GUID = pcm.innerBEGuid Then
                            myInnerBE = BE
                        End If
                        If BE.GUID = pcm.outerBEGuid Then
                            myOuterBE = BE
                        End If
                        ' The central element is looked for only for PCMs with two positions.
                        If pcm.twoInsertionPoints Then
                            If BE.GUID = pcm.centralBEGuid Then
                                myCentralBE = BE
                            End If
                        End If
                    Next
                End If
            Next

            Dim mybe As TBD.buildingElement
            ' Refreshed so an element added earlier in this run can be found.
            updateTBDBECol()
            If PCMBEFound = False Then
                Dim mybeCount As Long = 0
                For Each mybe In myTBDBECollection
                    mybeCount = mybeCount + 1
                    ' Recognised by the name "PCM_BE" together with a construction named "PCM".
                    ' IndexpcmBE is its 1-based position in the refreshed snapshot, and with
                    ' several matches the last one wins.
                    If mybe.name = "PCM_BE" Then
                        If mybe.GetConstruction IsNot Nothing Then
                            If mybe.GetConstruction.name = "PCM" Then
                                PCMBEFound = True
                                IndexpcmBE = mybeCount
                            End If
                        End If
                    End If
                Next
            End If

            If PCMBEFound = False Then
                ' Created only when no existing one was found; later calls reuse it through the
                ' latch.
                PCMBE = myBuilding.AddBuildingElement
                With PCMBE
                    ' Same setup as other new elements here: random colour, zero width, neither
                    ' ghost nor ground.
                    .colour = RGB(RandomNum, RandomNum, RandomNum)
                    .description = ""
                    .ghost = False
                    .ground = False
                    .name = "PCM_BE"
                    .width = 0
                End With
            Else
                PCMBE = myTBDBECollection.Item(IndexpcmBE)
            End If

            'creates construction
            l = 0
            ' All constructions are collected, keyed by index, so the "PCM" one can be found and
            ' then fetched by its 1-based position.
            Do While Not myBuilding.GetConstruction(l) Is Nothing
                conRef.Add(myBuilding.GetConstruction(l), CStr(l))
                l = l + 1
            Loop

            l = 0
            Dim myconObject As Object
            If PCMConFound = False Then
                Dim myconCount As Long = 0
                For Each myconObject In conRef
                    myconCount = myconCount + 1
                    ' A construction counts only when its name is "PCM" and its description is
                    ' "PCM_Construction", the pair given to the one made below.
                    If myconObject.name = "PCM" Then
                        If myconObject.description = "PCM_Construction" Then
                            PCMConFound = True
                            IndexpcmCon = myconCount
                        End If
                    End If
                Next
            End If

            Dim PCMConst As TBD.material
            Dim n As Long
            If PCMConFound = False Then
                Dim myBuildCon As TBD.Construction
                ' A one-layer external-wall construction holding a single insulating material.
                conding = myBuilding.AddConstruction
                With conding
                    .type = TBD.ConstructionTypes.tbdExternalWall
                    .name = "PCM"
                    .description = "PCM_Construction"
                    ' AddMaterial returns the new layer, which is filled in below.
                    PCMConst = .AddMaterial
                End With
                With PCMConst
                    .type = TBD.MaterialTypes.tbdInsulating
                    .name = "PCM_Ins"
                    .description = "PCM_Insulation layer"
                    .width = 1.0#
                    .conductivity = 0.03
                    .specificHeat = 1200.0#
                    .density = 25
                    .vapourDiffusionFactor = 67.0#
                    .externalSolarReflectance = 0.6
                    .internalSolarReflectance = 0.6
                    .externalLightReflectance = 0
                    .internalLightReflectance = 0
                    .externalEmissivity = 0.9
                    .internalEmissivity = 0.9
                    .isBlind = 0
                    'done
                End With
                ' The construction's own width for layer 1 is set to match the material's 1.0.
                conding.materialWidth(1) = 1.0#
            Else
                conding = conRef.Item(IndexpcmCon)
            End If
            ' Assigned on every call, whether the construction was found or made.
            PCMBE.AssignConstruction(conding)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the zone snapshot from the building. Keys are GUIDs, so two zones with the same
    ''' GUID would make Add throw.
    ''' </summary>
    Public Sub updateZonesCol()

        Dim z As Long
        'Builds tbd zone collection
        z = 0
        myTBDZoneCollection.Clear()
        Do While Not myBuilding.GetZone(z) Is Nothing
            myTBDZoneCollection.Add(myBuilding.GetZone(z), myBuilding.GetZone(z).GUID)
            z = z + 1
        Loop
    End Sub

    ''' <summary>
    ''' Rebuilds the construction snapshot in building order, keyed "0", "1" and so on.
    ''' </summary>
    Public Sub updateTBDConCollection()

        Dim c As Long
        c = 0
        myTBDConCollection.Clear()
        Do While Not myBuilding.GetConstruction(c) Is Nothing
            myTBDConCollection.Add(myBuilding.GetConstruction(c), CStr(c))
            c = c + 1
        Loop
    End Sub

    ''' <summary>
    ''' Rebuilds the element snapshot keyed by GUID, which deleteUnusedTBDBEs relies on for Contains
    ''' and Remove.
    ''' </summary>
    Public Sub updateTBDBECol()

        Dim c As Long
        c = 0
        myTBDBECollection.Clear()
        Do While Not myBuilding.GetBuildingElement(c) Is Nothing
            myTBDBECollection.Add(myBuilding.GetBuildingElement(c), myBuilding.GetBuildingElement(c).GUID)
            c = c + 1
        Loop
    End Sub

    ''' <summary>
    ''' Rebuilds the internal-condition snapshot in building order.
    ''' </summary>
    Public Sub updateInternalConditionsCol()

        Dim ic As Long
        ic = 0
        myTBDICCollection.Clear()
        Do While Not myBuilding.GetIC(ic) Is Nothing
            myTBDICCollection.Add(myBuilding.GetIC(ic), CStr(ic))
            ic = ic + 1
        Loop

    End Sub

    ''' <summary>
    ''' Gives each element in myIOBEColl the first construction in the snapshot with exactly the
    ''' same name. The construction snapshot must be refreshed first, or new constructions are
    ''' missed.
    ''' </summary>
    Public Sub assignConsToIOBEs(ByVal myIOBEColl As Collection)

        Dim myIOBE As Object

        Dim cnt As Long = 0
        Dim myConObject As Object
        For Each myIOBE In myIOBEColl
            cnt = 0
            For Each myConObject In myTBDConCollection
                cnt = cnt + 1
                If myConObject.name = myIOBE.name Then
                    myIOBE.AssignConstruction(myConObject)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' For each PCM whose split constructions do not exist yet, copies its element's construction
    ''' into an inner and an outer construction, plus a central one with two positions, cut at
    ''' splitLayer1 and splitLayer2. Insulating layers become non-insulating in every copy, and the
    ''' layer faces at a cut get emissivity eM. Where a cut would leave a gas layer at a face, a
    ''' 0.00002-wide copy of the solid layer across the cut is added there and non-fatal error type
    ''' 7 is recorded. The element snapshot must be refreshed before this runs.
    ''' </summary>
    Public Sub splitPCMconstructions()

        'splits exposed pcm construction into two or three parts
        Dim myBE1 As TBD.buildingElement = Nothing
        Dim myCon As TBD.Construction
        Dim myPCMConInner As TBD.Construction
        Dim myPCMConOuter As TBD.Construction
        Dim myPCMConCentral As TBD.Construction
        Dim y As Long
        Dim myPCMFirstLayerExposed As Boolean
        Dim myPCMLastLayerExposed As Boolean
        Dim myPCMMidLayerExposed As Boolean
        Dim myPCMMidLayer1Exposed As Boolean
        Dim novMat As Long
        Dim addInner As Boolean

        Dim myMat1 As TBD.material
        ' Emissivity given to layer faces created by a cut.
        Dim eM As Double = 0.01
        Dim X As Long
        For Each myPCM1 As libTDE.tdePCM In myTDEDoc.PCMCollection
            myPCMFirstLayerExposed = False
            myPCMLastLayerExposed = False
            myPCMMidLayerExposed = False
            myPCMMidLayer1Exposed = False
            novMat = 0
            For Each myBE As Object In myTBDBECollection
                If myBE.guid = myPCM1.guid Then
                    myBE1 = myBE
                    Exit For
                End If
            Next
            myCon = myBE1.GetConstruction
            y = 0
            addInner = True
            Dim myListBoxNames1 As New Collection
            Dim tempListbox As New Collection
            ' All constructions are collected to check for earlier splits.
            Do Until myBuilding.GetConstruction(y) Is Nothing
                myListBoxNames1.Add(myBuilding.GetConstruction(y), CStr(y))
                y = y + 1
            Loop
            ' Any existing "_Inner", "_Outer" or, with two positions, "_Central" construction for
            ' this display name means the PCM was split before; it is skipped, so repeated builds
            ' add no copies.
            For Each conObj In myListBoxNames1
                If conObj.name = myPCM1.displayName & "_Inner" Then
                    addInner = False
                End If
                If conObj.name = myPCM1.displayName & "_Outer" Then
                    addInner = False
                End If
                If myPCM1.twoInsertionPoints = True Then
                    If conObj.name = myPCM1.displayName & "_Central" Then
                        addInner = False
                    End If
                End If
            Next
            If addInner = True Then

                y = 1
                ' Layers are 1-based and read until materials returns Nothing; tempListbox keys
                ' them "1", "2" and so on.
                Do Until myCon.materials(y) Is Nothing
                    tempListbox.Add(myCon.materials(y), CStr(y))
                    y = y + 1
                Loop
                Dim j As Long
                ' splitLayer1 is the last layer of the inner part, in 1-based layer order. With
                ' five layers and splitLayer1 = 2, the inner construction gets layers 1–2 and the
                ' outer gets 3–5. With two insertion points and splitLayer2 = 4, the central part
                ' gets 3–4 and the outer only layer 5. splitLayer1 + 1, and splitLayer2 + 1 when
                ' there are two points, must be valid layer numbers, or Item throws.
                ' The PCM layer substitutes the chosen layer (substitute material: the inner part
                ' ends before splitLayer1) or the whole construction (substitute construction: no
                ' inner and no outer layers, so no cut to check); inserted, it comes after splitLayer1.
                Dim innerLast As Long = myPCM1.splitLayer1
                ' Example with five layers and splitLayer1 = 3: plain insertion gives inner layers
                ' 1–3. Substitute material gives inner 1–2, and since the outer part still starts
                ' at 4, layer 3 goes to neither part.
                If myPCM1.pcmSubMat Then innerLast = myPCM1.splitLayer1 - 1
                If myPCM1.pcmSubCon Then innerLast = 0
                ' If the inner part ends in gas, that layer keeps its own emissivity and a thin
                ' copy of the next layer is appended, which then carries eM.
                If innerLast > 0 AndAlso tempListbox.Item(innerLast).type = TBD.MaterialTypes.tbdGas Then
                    myPCMFirstLayerExposed = True
                    Dim myError1 As New clsErr
                    numErrors = numErrors + 1
                    myError1.ErrMsg = myBE1.name & "_Inner building element had an exposed gas layer, a material layer has been added."
                    myError1.ErrRef = numErrors
                    myError1.ErrType = 7
                    myError1.IsFatalError = False
                    myErrorCol.Add(myError1, myError1.ErrRef)
                End If

                ' If the first layer after the cut is gas, the following part (central with two
                ' positions, outer with one) gets a thin copy of layer splitLayer1 in front.
                If Not myPCM1.pcmSubCon AndAlso tempListbox.Item(myPCM1.splitLayer1 + 1).type = TBD.MaterialTypes.tbdGas Then
                    If myPCM1.twoInsertionPoints = True Then
                        myPCMMidLayer1Exposed = True
                    Else
                        myPCMMidLayerExposed = True
                    End If
                    Dim myError1 As New clsErr
                    numErrors = numErrors + 1
                    With myError1
                        If myPCM1.twoInsertionPoints = True Then
                            .ErrMsg = myBE1.name & "_Central building element had an exposed gas layer, a material layer has been added."
                        Else
                            .ErrMsg = myBE1.name & "_Outer building element had an exposed gas layer, a material layer has been added."
                        End If
                        .ErrRef = numErrors
                        .ErrType = 7
                        .IsFatalError = False
                    End With
                    myErrorCol.Add(myError1, myError1.ErrRef)
                End If

                If myPCM1.twoInsertionPoints = True Then
                    ' If the last central layer is gas, the central part gets a thin copy of layer
                    ' splitLayer2 + 1 appended.
                    myMat1 = tempListbox.Item(myPCM1.splitLayer2)
                    If myMat1.type = TBD.MaterialTypes.tbdGas Then
                        myPCMLastLayerExposed = True
                        Dim myError1 As New clsErr
                        numErrors = numErrors + 1
                        myError1.ErrMsg = myBE1.name & "_Central building element had an exposed gas layer, a material layer has been added."
                        myError1.ErrRef = numErrors
                        myError1.ErrType = 7
                        myError1.IsFatalError = False
                        myErrorCol.Add(myError1, myError1.ErrRef)
                    End If
                    ' If the first outer layer is gas, the outer part gets a thin copy of layer
                    ' splitLayer2 in front.
                    myMat1 = tempListbox.Item(myPCM1.splitLayer2 + 1)
                    If myMat1.type = TBD.MaterialTypes.tbdGas Then
                        myPCMMidLayerExposed = True
                        Dim myError1 As New clsErr
                        numErrors = numErrors + 1
                        myError1.ErrMsg = myBE1.name & "_Outer building element had an exposed gas layer, a material layer has been added."
                        myError1.ErrRef = numErrors
                        myError1.ErrType = 7
                        myError1.IsFatalError = False
                        myErrorCol.Add(myError1, myError1.ErrRef)
                    End If
                End If

                ' One position: an inner and an outer construction.
                If myPCM1.twoInsertionPoints = False Then
                    'inner
                    With myMat1
                        ' Named after the element, so "Wall" gives "Wall_Inner", the same name
                        ' createInnerOuterBEs later gives the element.
                        myPCMConInner = myBuilding.AddConstruction
                        myPCMConInner.type = myCon.type
                        myPCMConInner.name = myBE1.name & "_Inner"
                        myPCMConInner.description = myCon.description & "-split inner"
                        ' Layers 1 to innerLast are copied; none are copied when innerLast is 0.
                        Dim m As TBD.material
                        For x = 1 To innerLast
                            m = myPCMConInner.AddMaterial
                            myMat1 = tempListbox.Item(x)
                            With m
                                ' Insulating layers become non-insulating in the copy; other types
                                ' are kept.
                                If myMat1.type = TBD.MaterialTypes.tbdInsulating Then
                                    .type = TBD.MaterialTypes.tbdNonInsulating
                                Else
                                    .type = myMat1.type
                                End If
                                .conductivity = myMat1.conductivity
                                .convectionCoefficient = myMat1.convectionCoefficient
                                .density = myMat1.density
                                .description = myMat1.description
                                ' Only the last inner layer, the face at the cut, gets eM, unless
                                ' it is gas; in that case the appended thin layer takes that role.
                                If x = innerLast Then
                                    If myPCMFirstLayerExposed = True Then
                                        .externalEmissivity = myMat1.externalEmissivity
                                        .internalEmissivity = myMat1.internalEmissivity
                                    Else
                                        .externalEmissivity = eM
                                        .internalEmissivity = eM
                                    End If
                                Else
                                    .externalEmissivity = myMat1.externalEmissivity
                                    .internalEmissivity = myMat1.internalEmissivity
                                End If
                                .externalLightReflectance = myMat1.externalLightReflectance
                                .externalSolarReflectance = myMat1.externalSolarReflectance
                                .internalLightReflectance = myMat1.internalLightReflectance
                                .internalSolarReflectance = myMat1.internalSolarReflectance
                                .isBlind = myMat1.isBlind
                                .lightTransmittance = myMat1.lightTransmittance
                                .name = myMat1.name
                                .solarTransmittance = myMat1.solarTransmittance
                                .specificHeat = myMat1.specificHeat
                                .vapourDiffusionFactor = myMat1.vapourDiffusionFactor
                                ' A construction width of 0.00002 or less falls back to the
                                ' material's own width; otherwise the construction's width is
                                ' kept. The chosen value is written at the same position in the
                                ' copy.
                                If myCon.materialWidth(x) <= 0.00002 Then
                                    .width = myMat1.width
                                Else
                                    .width = myCon.materialWidth(x)
                                End If
                                myPCMConInner.materialWidth(x) = .width
                            End With
                        Next
                        ' The thin layer is appended after innerLast, so its width is set at
                        ' position innerLast + 1.
                        If myPCMFirstLayerExposed = True Then
                            Dim m1 As TBD.material = myPCMConInner.AddMaterial
                            myMat1 = tempListbox.Item(myPCM1.splitLayer1 + 1)
                            With m1
                                If myMat1.type = TBD.MaterialTypes.tbdInsulating Then
                                    .type = TBD.MaterialTypes.tbdNonInsulating
                                Else
                                    .type = myMat1.type
                                End If
                                .conductivity = myMat1.conductivity
                                .convectionCoefficient = myMat1.convectionCoefficient
                                .density = myMat1.density
                                .description = myMat1.description
                                .externalEmissivity = eM
                                .externalLightReflectance = myMat1.externalLightReflectance
                                .externalSolarReflectance = myMat1.externalSolarReflectance
                                .internalEmissivity = eM
                                .internalLightReflectance = myMat1.internalLightReflectance
                                .internalSolarReflectance = myMat1.internalSolarReflectance
                                .isBlind = myMat1.isBlind
                                .lightTransmittance = myMat1.lightTransmittance
                                .name = myMat1.name
                                .solarTransmittance = myMat1.solarTransmittance
                                .specificHeat = myMat1.specificHeat
                                .vapourDiffusionFactor = myMat1.vapourDiffusionFactor
                                .width = 0.00002
                                myPCMConInner.materialWidth(innerLast + 1) = 0.00002
                            End With
                        End If
                        myPCMConInner.GetUValue()
                        'outer
                        myPCMConOuter = myBuilding.AddConstruction
                        ' The outer copy keeps the original type, and its description gets "-split
                        ' outer" added.
                        myPCMConOuter.type = myCon.type
                        myPCMConOuter.name = myBE1.name & "_Outer"
                        myPCMConOuter.description = myCon.description & "-split outer"
                        Dim m2 As TBD.material
                        ' novMat = 1 moves the copied layers one place down to make room for the
                        ' thin layer at position 1.
                        If myPCMMidLayerExposed = True Then
                            novMat = 1
                            m2 = myPCMConOuter.AddMaterial
                            myMat1 = tempListbox.Item(myPCM1.splitLayer1)
                            With m2
                                If myMat1.type = TBD.MaterialTypes.tbdInsulating Then
                                    .type = TBD.MaterialTypes.tbdNonInsulating
                                Else
                                    .type = myMat1.type
                                End If
                                .conductivity = myMat1.conductivity
                                .convectionCoefficient = myMat1.convectionCoefficient
                                .density = myMat1.density
                                .description = myMat1.description
                                .externalEmissivity = eM
                                .externalLightReflectance = myMat1.externalLightReflectance
                                .externalSolarReflectance = myMat1.externalSolarReflectance
                                .internalEmissivity = eM
                                .internalLightReflectance = myMat1.internalLightReflectance
                                .internalSolarReflectance = myMat1.internalSolarReflectance
                                .isBlind = myMat1.isBlind
                                .lightTransmittance = myMat1.lightTransmittance
                                .name = myMat1.name
                                .solarTransmittance = myMat1.solarTransmittance
                                .specificHeat = myMat1.specificHeat
                                .vapourDiffusionFactor = myMat1.vapourDiffusionFactor
                                .width = 0.00002
                                myPCMConOuter.materialWidth(1) = 0.00002
                            End With
                        End If
                        Dim n1 As Long
                        n1 = 0
                        Dim m3 As TBD.material
                        ' Outer layers run from splitLayer1 + 1 to the last. With a substitute
                        ' construction the start is Count + 1, so the loop is empty. Example with
                        ' five layers, split at 2 and layer 3 gas: the outer part is the thin copy
                        ' of layer 2, then layers 3, 4 and 5 at positions 2 to 4.
                        For x = If(myPCM1.pcmSubCon, tempListbox.Count + 1, myPCM1.splitLayer1 + 1) To (tempListbox.Count)
                            m3 = myPCMConOuter.AddMaterial
                            n1 = n1 + 1
                            myMat1 = tempListbox.Item(x)
                            With m3
                                If myMat1.type = TBD.MaterialTypes.tbdInsulating Then
                                    .type = TBD.MaterialTypes.tbdNonInsulating
                                Else
                                    .type = myMat1.type
                                End If
                                .conductivity = myMat1.conductivity
                                .convectionCoefficient = myMat1.convectionCoefficient
                                .density = myMat1.density
                                .description = myMat1.description
                                ' The first outer layer faces the cut and gets eM, unless it is
                                ' the gas layer behind a thin copy.
                                If x = (myPCM1.splitLayer1 + 1) Then
                                    If myPCMMidLayerExposed = True Then
                                        .externalEmissivity = myMat1.externalEmissivity
                                        .internalEmissivity = myMat1.internalEmissivity
                                    Else
                                        .externalEmissivity = eM
                                        .internalEmissivity = eM
                                    End If
                                Else
                                    .externalEmissivity = myMat1.externalEmissivity
                                    .internalEmissivity = myMat1.internalEmissivity
                                End If
                                .externalLightReflectance = myMat1.externalLightReflectance
                                .externalSolarReflectance = myMat1.externalSolarReflectance
                                .internalLightReflectance = myMat1.internalLightReflectance
                                .internalSolarReflectance = myMat1.internalSolarReflectance
                                .isBlind = myMat1.isBlind
                                .lightTransmittance = myMat1.lightTransmittance
                                .name = myMat1.name
                                .solarTransmittance = myMat1.solarTransmittance
                                .specificHeat = myMat1.specificHeat
                                .vapourDiffusionFactor = myMat1.vapourDiffusionFactor
                                If myCon.materialWidth(x) <= 0.00002 Then
                                    .width = myMat1.width
                                Else
                                    .width = myCon.materialWidth(x)
                                End If
                                ' n1 + novMat maps source layer x to its place in the copy.
                                myPCMConOuter.materialWidth(n1 + novMat) = .width
                            End With
                        Next
                        myPCMConOuter.GetUValue()
                    End With
                Else
                    'inner
                    With myMat1
                        ' Two positions: inner, central and outer constructions. Here the inner
                        ' part ends at splitLayer1; pcmSubMat and pcmSubCon are not applied in
                        ' this branch.
                        myPCMConInner = myBuilding.AddConstruction
                        myPCMConInner.type = myCon.type
                        myPCMConInner.name = myBE1.name & "_Inner"
                        myPCMConInner.description = myCon.description & "-split inner"
                        Dim m As TBD.material
                        For x = 1 To myPCM1.splitLayer1
                            m = myPCMConInner.AddMaterial
                            myMat1 = tempListbox.Item(x)
                            With m
                                If myMat1.type = TBD.MaterialTypes.tbdInsulating Then
                                    .type = TBD.MaterialTypes.tbdNonInsulating
                                Else
                                    .type = myMat1.type
                                End If
                                .conductivity = myMat1.conductivity
                                .convectionCoefficient = myMat1.convectionCoefficient
                                .density = myMat1.density
                                .description = myMat1.description
                                ' The face at the first cut gets eM unless it is gas.
                                If x = myPCM1.splitLayer1 Then
                                    If myPCMFirstLayerExposed = True Then
                                        .externalEmissivity = myMat1.externalEmissivity
                                        .internalEmissivity = myMat1.internalEmissivity
                                    Else
                                        .externalEmissivity = eM
                                        .internalEmissivity = eM
                                    End If
                                Else
                                    .externalEmissivity = myMat1.externalEmissivity
                                    .internalEmissivity = myMat1.internalEmissivity
                                End If
                                .externalLightReflectance = myMat1.externalLightReflectance
                                .externalSolarReflectance = myMat1.externalSolarReflectance
                                .internalLightReflectance = myMat1.internalLightReflectance
                                .internalSolarReflectance = myMat1.internalSolarReflectance
                                .isBlind = myMat1.isBlind
                                .lightTransmittance = myMat1.lightTransmittance
                                .name = myMat1.name
                                .solarTransmittance = myMat1.solarTransmittance
                                .specificHeat = myMat1.specificHeat
                                .vapourDiffusionFactor = myMat1.vapourDiffusionFactor
                                If myCon.materialWidth(x) <= 0.00002 Then
                                    .width = myMat1.width
                                Else
                                    .width = myCon.materialWidth(x)
                                End If
                                myPCMConInner.materialWidth(x) = .width
                            End With
                        Next
                        If myPCMFirstLayerExposed = True Then
                            Dim m1 As TBD.material = myPCMConInner.AddMaterial
                            myMat1 = tempListbox.Item(myPCM1.splitLayer1 + 1)
                            With m1
                                If myMat1.type = TBD.MaterialTypes.tbdInsulating Then
                                    .type = TBD.MaterialTypes.tbdNonInsulating
                                Else
                                    .type = myMat1.type
                                End If
                                .conductivity = myMat1.conductivity
                                .convectionCoefficient = myMat1.convectionCoefficient
                                .density = myMat1.density
                                .description = myMat1.description
                                .externalEmissivity = eM
                                .externalLightReflectance = myMat1.externalLightReflectance
                                .externalSolarReflectance = myMat1.externalSolarReflectance
                                .internalEmissivity = eM
                                .internalLightReflectance = myMat1.internalLightReflectance
                                .internalSolarReflectance = myMat1.internalSolarReflectance
                                .isBlind = myMat1.isBlind
                                .lightTransmittance = myMat1.lightTransmittance
                                .name = myMat1.name
                                .solarTransmittance = myMat1.solarTransmittance
                                .specificHeat = myMat1.specificHeat
                                .vapourDiffusionFactor = myMat1.vapourDiffusionFactor
                                .width = 0.00002
                                myPCMConInner.materialWidth(myPCM1.splitLayer1 + 1) = 0.00002
                            End With
                        End If
                        myPCMConInner.GetUValue()
                        'central
                        myPCMConCentral = myBuilding.AddConstruction
                        ' The central copy holds layers splitLayer1 + 1 to splitLayer2.
                        myPCMConCentral.type = myCon.type
                        myPCMConCentral.name = myBE1.name & "_Central"
                        myPCMConCentral.description = myCon.description & "-split central"
                        Dim m0 As TBD.material
                        ' A thin copy of layer splitLayer1 goes at the front when the first
                        ' central layer is gas.
                        If myPCMMidLayer1Exposed = True Then
                            novMat = 1
                            m0 = myPCMConCentral.AddMaterial
                            myMat1 = tempListbox.Item(myPCM1.splitLayer1)
                            With m0
                                If myMat1.type = TBD.MaterialTypes.tbdInsulating Then
                                    .type = TBD.MaterialTypes.tbdNonInsulating
                                Else
                                    .type = myMat1.type
                                End If
                                .conductivity = myMat1.conductivity
                                .convectionCoefficient = myMat1.convectionCoefficient
                                .density = myMat1.density
                                .description = myMat1.description
                                .externalEmissivity = eM
                                .externalLightReflectance = myMat1.externalLightReflectance
                                .externalSolarReflectance = myMat1.externalSolarReflectance
                                .internalEmissivity = eM
                                .internalLightReflectance = myMat1.internalLightReflectance
                                .internalSolarReflectance = myMat1.internalSolarReflectance
                                .isBlind = myMat1.isBlind
                                .lightTransmittance = myMat1.lightTransmittance
                                .name = myMat1.name
                                .solarTransmittance = myMat1.solarTransmittance
                                .specificHeat = myMat1.specificHeat
                                .vapourDiffusionFactor = myMat1.vapourDiffusionFactor
                                .width = 0.00002
                                myPCMConCentral.materialWidth(1) = 0.00002
                            End With
                        Else
                            novMat = 0
                        End If
                        Dim n As Long
                        n = 0
                        For x = (myPCM1.splitLayer1 + 1) To (myPCM1.splitLayer2)
                            m = myPCMConCentral.AddMaterial
                            n = n + 1
                            myMat1 = tempListbox.Item(x)
                            With m
                                If myMat1.type = TBD.MaterialTypes.tbdInsulating Then
                                    .type = TBD.MaterialTypes.tbdNonInsulating
                                Else
                                    .type = myMat1.type
                                End If
                                .conductivity = myMat1.conductivity
                                .convectionCoefficient = myMat1.convectionCoefficient
                                .density = myMat1.density
                                .description = myMat1.description
                                ' The first central layer faces the first cut and the last faces
                                ' the second; each gets eM unless it is the exposed gas layer. A
                                ' central part with a single layer is decided by the second rule,
                                ' which is applied last.
                                If x = (myPCM1.splitLayer1 + 1) Then
                                    If myPCMMidLayer1Exposed = True Then
                                        .externalEmissivity = myMat1.externalEmissivity
                                        .internalEmissivity = myMat1.internalEmissivity
                                    Else
                                        .externalEmissivity = eM
                                        .internalEmissivity = eM
                                    End If
                                Else
                                    .externalEmissivity = myMat1.externalEmissivity
                                    .internalEmissivity = myMat1.internalEmissivity
                                End If
                                If x = myPCM1.splitLayer2 Then
                                    If myPCMLastLayerExposed = True Then
                                        .externalEmissivity = myMat1.externalEmissivity
                                        .internalEmissivity = myMat1.internalEmissivity
                                    Else
                                        .externalEmissivity = eM
                                        .internalEmissivity = eM
                                    End If
                                ElseIf x <> (myPCM1.splitLayer1 + 1) Then
                                    .externalEmissivity = myMat1.externalEmissivity
                                    .internalEmissivity = myMat1.internalEmissivity
                                End If
                                .externalLightReflectance = myMat1.externalLightReflectance
                                .externalSolarReflectance = myMat1.externalSolarReflectance
                                .internalLightReflectance = myMat1.internalLightReflectance
                                .internalSolarReflectance = myMat1.internalSolarReflectance
                                .isBlind = myMat1.isBlind
                                .lightTransmittance = myMat1.lightTransmittance
                                .name = myMat1.name
                                .solarTransmittance = myMat1.solarTransmittance
                                .specificHeat = myMat1.specificHeat
                                .vapourDiffusionFactor = myMat1.vapourDiffusionFactor
                                If myCon.materialWidth(x) <= 0.00002 Then
                                    .width = myMat1.width
                                Else
                                    .width = myCon.materialWidth(x)
                                End If
                                ' n + novMat places layer x after any thin front layer.
                                myPCMConCentral.materialWidth(n + novMat) = .width
                            End With
                        Next
                        ' A thin copy of layer splitLayer2 + 1 is appended when the last central
                        ' layer is gas.
                        If myPCMLastLayerExposed = True Then
                            novMat = 2
                            Dim m4 As TBD.material = myPCMConCentral.AddMaterial
                            myMat1 = tempListbox.Item(myPCM1.splitLayer2 + 1)
                            With m4
                                If myMat1.type = TBD.MaterialTypes.tbdInsulating Then
                                    .type = TBD.MaterialTypes.tbdNonInsulating
                                Else
                                    .type = myMat1.type
                                End If
                                .conductivity = myMat1.conductivity
                                .convectionCoefficient = myMat1.convectionCoefficient
                                .density = myMat1.density
                                .description = myMat1.description
                                .externalEmissivity = eM
                                .internalEmissivity = eM
                                .externalLightReflectance = myMat1.externalLightReflectance
                                .externalSolarReflectance = myMat1.externalSolarReflectance
                                .internalLightReflectance = myMat1.internalLightReflectance
                                .internalSolarReflectance = myMat1.internalSolarReflectance
                                .isBlind = myMat1.isBlind
                                .lightTransmittance = myMat1.lightTransmittance
                                .name = myMat1.name
                                .solarTransmittance = myMat1.solarTransmittance
                                .specificHeat = myMat1.specificHeat
                                .vapourDiffusionFactor = myMat1.vapourDiffusionFactor
                                .width = 0.00002
                                myPCMConCentral.materialWidth(n + novMat) = 0.00002
                            End With
                        End If
                        myPCMConCentral.GetUValue()
                        'outer
                        myPCMConOuter = myBuilding.AddConstruction
                        ' The outer copy holds layers splitLayer2 + 1 to the end, after a thin
                        ' copy of layer splitLayer2 when the first of them is gas.
                        myPCMConOuter.type = myCon.type
                        myPCMConOuter.name = myBE1.name & "_Outer"
                        myPCMConOuter.description = myCon.description & "-split outer"
                        Dim m2 As TBD.material
                        If myPCMMidLayerExposed = True Then
                            novMat = 1
                            m2 = myPCMConOuter.AddMaterial
                            myMat1 = tempListbox.Item(myPCM1.splitLayer2)
                            With m2
                                If myMat1.type = TBD.MaterialTypes.tbdInsulating Then
                                    .type = TBD.MaterialTypes.tbdNonInsulating
                                Else
                                    .type = myMat1.type
                                End If
                                .conductivity = myMat1.conductivity
                                .convectionCoefficient = myMat1.convectionCoefficient
                                .density = myMat1.density
                                .description = myMat1.description
                                .externalEmissivity = eM
                                .externalLightReflectance = myMat1.externalLightReflectance
                                .externalSolarReflectance = myMat1.externalSolarReflectance
                                .internalEmissivity = eM
                                .internalLightReflectance = myMat1.internalLightReflectance
                                .internalSolarReflectance = myMat1.internalSolarReflectance
                                .isBlind = myMat1.isBlind
                                .lightTransmittance = myMat1.lightTransmittance
                                .name = myMat1.name
                                .solarTransmittance = myMat1.solarTransmittance
                                .specificHeat = myMat1.specificHeat
                                .vapourDiffusionFactor = myMat1.vapourDiffusionFactor
                                .width = 0.00002
                                myPCMConOuter.materialWidth(1) = 0.00002
                            End With
                        Else
                            novMat = 0
                        End If
                        Dim n1 As Long
                        n1 = 0
                        Dim m3 As TBD.material
                        For x = (myPCM1.splitLayer2 + 1) To (tempListbox.Count)
                            m3 = myPCMConOuter.AddMaterial
                            n1 = n1 + 1
                            myMat1 = tempListbox.Item(x)
                            With m3
                                If myMat1.type = TBD.MaterialTypes.tbdInsulating Then
                                    .type = TBD.MaterialTypes.tbdNonInsulating
                                Else
                                    .type = myMat1.type
                                End If
                                .conductivity = myMat1.conductivity
                                .convectionCoefficient = myMat1.convectionCoefficient
                                .density = myMat1.density
                                .description = myMat1.description
                                ' The first outer layer faces the second cut.
                                If x = myPCM1.splitLayer2 + 1 Then
                                    If myPCMMidLayerExposed = True Then
                                        .externalEmissivity = myMat1.externalEmissivity
                                        .internalEmissivity = myMat1.internalEmissivity
                                    Else
                                        .externalEmissivity = eM
                                        .internalEmissivity = eM
                                    End If
                                Else
                                    .externalEmissivity = myMat1.externalEmissivity
                                    .internalEmissivity = myMat1.internalEmissivity
                                End If
                                .externalLightReflectance = myMat1.externalLightReflectance
                                .externalSolarReflectance = myMat1.externalSolarReflectance
                                .internalLightReflectance = myMat1.internalLightReflectance
                                .internalSolarReflectance = myMat1.internalSolarReflectance
                                .isBlind = myMat1.isBlind
                                .lightTransmittance = myMat1.lightTransmittance
                                .name = myMat1.name
                                .solarTransmittance = myMat1.solarTransmittance
                                .specificHeat = myMat1.specificHeat
                                .vapourDiffusionFactor = myMat1.vapourDiffusionFactor
                                If myCon.materialWidth(x) <= 0.00002 Then
                                    .width = myMat1.width
                                Else
                                    .width = myCon.materialWidth(x)
                                End If
                                myPCMConOuter.materialWidth(n1 + novMat) = .width
                            End With
                        Next
                        myPCMConOuter.GetUValue()
                    End With
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each PCM whose outer element does not exist yet, turns its building element into the
    ''' inner element and adds new outer and, with two positions, central elements, storing their
    ''' GUIDs on the PCM record. The inner element keeps its GUID, so afterwards pcm.guid equals
    ''' pcm.innerBEGuid; the finishing passes test that equality. With PhaseChange True, all of them
    ''' go into PCMIOBECollection keyed by GUID, which DoWork and setupIOBuildingElements read.
    ''' </summary>
    Public Sub createInnerOuterBEs(ByVal mytdePCMcoll As ObjectModel.Collection(Of libTDE.tdePCM), ByVal PhaseChange As Boolean)

        Dim myBEadd As Boolean
        Dim myBE1 As TBD.buildingElement = Nothing
        Dim myIEBE As TBD.buildingElement
        Dim myOEBE As TBD.buildingElement

        For Each pcm In mytdePCMcoll
            ' The element is located by its GUID in the snapshot.
            For Each BE As TBD.buildingElement In myTBDBECollection
                If BE.GUID = pcm.guid Then
                    myBE1 = BE
                    Exit For
                End If
            Next

            'deals with multiple splits in pcm, ie inner outer and if needed central materials and BEs
            'check for outer if we are in here, if we don't find it we are ok to rename BOTH lists (and common)
            myBEadd = True
            ' An element named displayName & "_Outer" means the PCM was handled in an earlier
            ' build. Then nothing is renamed or added, and PCMIOBECollection gets nothing for this
            ' PCM.
            For Each BE As Object In myTBDBECollection
                If BE.name = pcm.displayName & "_Outer" Then
                    myBEadd = False
                    Exit For
                End If
            Next

            'appears it doesn't exist, if starting from scratch, rename original copied components
            If myBEadd = True Then

                'rename common elements
                myBE1.name = myBE1.name & "_Inner"

                'rename and add IE Components
                pcm.innerBEGuid = myBE1.GUID
                ' The inner name is the element's own name plus "_Inner", so "Wall" becomes
                ' "Wall_Inner"; the outer and central names use the PCM's display name.
                myBE1.GUID = pcm.innerBEGuid
                'sets up PCM BE collection
                If PhaseChange = True Then
                    PCMIOBECollection.Add(myBE1, myBE1.GUID)
                End If

                'add outer side as new
                myOEBE = myBuilding.AddBuildingElement
                ' The outer element copies description, ghost and ground from the inner one, with
                ' zero width and a random colour.
                With myOEBE
                    .colour = RGB(RandomNum, RandomNum, RandomNum)
                    .description = myBE1.description
                    .ghost = myBE1.ghost
                    .ground = myBE1.ground
                    .name = pcm.displayName & "_Outer"
                    .width = 0
                    pcm.outerBEGuid = myOEBE.GUID
                    .GUID = pcm.outerBEGuid
                    'sets up PCM BE collection
                    If PhaseChange = True Then
                        PCMIOBECollection.Add(myOEBE, .GUID)
                    End If
                End With

                'if central BE is needed add it as new
                If pcm.twoInsertionPoints = True Then
                    'add central components as a new BE
                    myIEBE = myBuilding.AddBuildingElement
                    ' The central element is built the same way.
                    With myIEBE
                        .colour = RGB(RandomNum, RandomNum, RandomNum)
                        .description = myBE1.description
                        .ghost = myBE1.ghost
                        .ground = myBE1.ground
                        .name = pcm.displayName & "_Central"
                        .width = 0
                        pcm.centralBEGuid = myIEBE.GUID
                        .GUID = pcm.centralBEGuid
                        'sets up PCM BE collection
                        If PhaseChange = True Then
                            PCMIOBECollection.Add(myIEBE, .GUID)
                        End If
                    End With
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gives a PCM zone one surface for each of N, E, S, W, floor and ceiling. The zone's surfaces
    ''' are sorted into these six directions, and each missing direction gets a small null surface
    ''' with a fixed outline, carrying PCMBE when PhaseChange is True. Two surfaces in the same
    ''' direction stop the program with fatal error type 8.
    ''' </summary>
    Public Sub completeMissingOrientations(ByVal myIEzone As TBD.zone, ByVal myAltitude As Double, ByVal PhaseChange As Boolean, ByVal IERoom As TBD.room, ByVal surfArea As Double)

        Dim myBlankCalc As New Collection
        Dim ActualRemainingSurfaces As New Collection
        Dim y As Long
        Dim objSur As TBD.zoneSurface
        Dim newSurface As TBD.zoneSurface
        Dim myOrientationName As String = ""
        Dim x As Single
        Dim yCoord As Single
        Dim y1 As Single

        ' Filler area is surfArea × 0.006079; for example, 20 gives 0.12158.
        Dim AreaAdjust As Double = (surfArea * 0.006079)

        ' Directions still missing; each surface found removes its entry.
        myBlankCalc.Add("N", "N")
        myBlankCalc.Add("E", "E")
        myBlankCalc.Add("S", "S")
        myBlankCalc.Add("W", "W")
        myBlankCalc.Add("Floor", "Floor")
        myBlankCalc.Add("Ceiling", "Ceiling")

        'Builds collection of existing surfaces...for regular buildings
        y = 0
        ' Surfaces are collected first because fillers are added to the same zone later.
        Do While Not myIEzone.GetSurface(y) Is Nothing
            ActualRemainingSurfaces.Add(myIEzone.GetSurface(y), CStr(y))
            y = y + 1
        Loop

        Dim i As Long
        For Each objSur In ActualRemainingSurfaces
            ' Inclination exactly 180 is a floor and exactly 0 a ceiling; other surfaces go by
            ' orientation. 315 and up, or below 45, is N; 225 to below 315 is W; 135 to below 225
            ' is S; 45 to below 135 is E. For example, the two surfaces behind an exposed wall at
            ' 200 degrees are S and N, so fillers go to E, W, floor and ceiling.
            Select Case objSur.inclination
                Case 180
                    myOrientationName = "Floor"
                Case 0
                    myOrientationName = "Ceiling"
                Case Else
                    Select Case objSur.orientation
                        Case Is >= 315
                            myOrientationName = "N"
                        Case Is >= 225
                            myOrientationName = "W"
                        Case Is >= 135
                            myOrientationName = "S"
                        Case Is >= 45
                            myOrientationName = "E"
                        Case Is < 45
                            myOrientationName = "N"
                    End Select
            End Select
            Try
                ' Remove throws when the entry is already gone, which happens when a second
                ' surface falls in the same direction; that case is handled as fatal.
                myBlankCalc.Remove(myOrientationName)
            Catch caught As Exception
                Trace.WriteLine("Orientation not Validated")
                Dim myError As New clsErr
                numErrors = numErrors + 1
                myError.ErrMsg = myIEzone.name & " zone: Surface orientation not validated."
                myError.ErrRef = numErrors
                myError.ErrType = 8
                myError.IsFatalError = True
                myErrorCol.Add(myError, myError.ErrRef)
                myTBDDoc = Nothing
                myBuilding = Nothing
                myTDEData = Nothing
                myTDEDoc = Nothing
                GC.Collect()
                ShutDown()
            End Try
        Next

        Dim myCardinal As Object
        ' Each remaining direction gets one null surface at the given altitude with area
        ' AreaAdjust.
        For Each myCardinal In myBlankCalc
            If myCardinal = "N" Then
                newSurface = myIEzone.AddSurface
                With newSurface
                    .altitude = myAltitude
                    ' Wall fillers get altitude range 0.005; floor and ceiling fillers get 0.
                    .altitudeRange = 0.005
                    .area = AreaAdjust
                    .inclination = 90
                    .type = tdeSurfaceTypes.Null
                    .orientation = 0
                    .reversed = 0
                    .planHydraulicDiameter = 0
                    If PhaseChange = True Then .buildingElement = PCMBE
                    .zone = myIEzone
                End With
                ' Room surface with a fixed outline, here a 2 × 1 rectangle in the plane y = 0.
                With IERoom.AddSurface
                    .zoneSurface = newSurface
                    .area = newSurface.area
                    .CreatePerimeter()
                    Dim myPolygon As TBD.Polygon = .GetPerimeter.CreateFace()
                    For i = 1 To 4
                        Select Case i
                            Case 1
                                x = 2
                                yCoord = 0
                                y1 = 1
                            Case 2
                                x = 2
                                yCoord = 0
                                y1 = 0
                            Case 3
                                x = 0
                                yCoord = 0
                                y1 = 0
                            Case 4
                                x = 0
                                yCoord = 0
                                y1 = 1
                        End Select
                        myPolygon.AddCoordinate(x, yCoord, y1)
                    Next
                End With
            ElseIf myCardinal = "E" Then
                newSurface = myIEzone.AddSurface
                With newSurface
                    .altitude = myAltitude
                    .altitudeRange = 0.005
                    .area = AreaAdjust
                    .inclination = 90
                    .type = tdeSurfaceTypes.Null
                    .orientation = 90
                    .reversed = 0
                    .planHydraulicDiameter = 0
                    If PhaseChange = True Then .buildingElement = PCMBE
                    .zone = myIEzone
                End With
                ' A 2 × 1 rectangle in the plane x = 2.
                With IERoom.AddSurface
                    .zoneSurface = newSurface
                    .area = newSurface.area
                    .CreatePerimeter()
                    Dim myPolygon As TBD.Polygon = .GetPerimeter.CreateFace()
                    For i = 1 To 4
                        Select Case i
                            Case 1
                                x = 2
                                yCoord = 0
                                y1 = 1
                            Case 2
                                x = 2
                                yCoord = 0
                                y1 = 0
                            Case 3
                                x = 2
                                yCoord = 2
                                y1 = 0
                            Case 4
                                x = 2
                                yCoord = 2
                                y1 = 1
                        End Select
                        myPolygon.AddCoordinate(x, yCoord, y1)
                    Next
                End With
            ElseIf myCardinal = "S" Then
                newSurface = myIEzone.AddSurface
                With newSurface
                    .altitude = myAltitude
                    .altitudeRange = 0.005
                    .area = AreaAdjust
                    .inclination = 90
                    .type = tdeSurfaceTypes.Null
                    .orientation = 180
                    .reversed = 0
                    .planHydraulicDiameter = 0
                    If PhaseChange = True Then .buildingElement = PCMBE
                    .zone = myIEzone
                End With
                ' The same rectangle as N, with its corners in the opposite order.
                With IERoom.AddSurface
                    .zoneSurface = newSurface
                    .area = newSurface.area
                    .CreatePerimeter()
                    Dim myPolygon As TBD.Polygon = .GetPerimeter.CreateFace()
                    For i = 1 To 4
                        Select Case i
                            Case 1
                                x = 0
                                yCoord = 0
                                y1 = 1
                            Case 2
                                x = 0
                                yCoord = 0
                                y1 = 0
                            Case 3
                                x = 2
                                yCoord = 0
                                y1 = 0
                            Case 4
                                x = 2
                                yCoord = 0
                                y1 = 1
                        End Select
                        myPolygon.AddCoordinate(x, yCoord, y1)
                    Next
                End With
            ElseIf myCardinal = "W" Then
                newSurface = myIEzone.AddSurface
                With newSurface
                    .altitude = myAltitude
                    .altitudeRange = 0.005
                    .area = AreaAdjust
                    .inclination = 90
                    .type = tdeSurfaceTypes.Null
                    .orientation = 270
                    .reversed = 0
                    .planHydraulicDiameter = 0
                    If PhaseChange = True Then .buildingElement = PCMBE
                    .zone = myIEzone
                End With
                ' The same plane as E, with its corners in the opposite order.
                With IERoom.AddSurface
                    .zoneSurface = newSurface
                    .area = newSurface.area
                    .CreatePerimeter()
                    Dim myPolygon As TBD.Polygon = .GetPerimeter.CreateFace()
                    For i = 1 To 4
                        Select Case i
                            Case 1
                                x = 2
                                yCoord = 2
                                y1 = 1
                            Case 2
                                x = 2
                                yCoord = 2
                                y1 = 0
                            Case 3
                                x = 2
                                yCoord = 0
                                y1 = 0
                            Case 4
                                x = 2
                                yCoord = 0
                                y1 = 1
                        End Select
                        myPolygon.AddCoordinate(x, yCoord, y1)
                    Next
                End With
            ElseIf myCardinal = "Floor" Then
                newSurface = myIEzone.AddSurface
                With newSurface
                    .altitude = myAltitude
                    .altitudeRange = 0
                    .area = AreaAdjust
                    .inclination = 180
                    .type = tdeSurfaceTypes.Null
                    .orientation = 0
                    .reversed = 0
                    .planHydraulicDiameter = 0
                    If PhaseChange = True Then .buildingElement = PCMBE
                    .zone = myIEzone
                End With
                ' A 1 × 1 square at z = 0.
                With IERoom.AddSurface
                    .zoneSurface = newSurface
                    .area = newSurface.area
                    .CreatePerimeter()
                    Dim myPolygon As TBD.Polygon = .GetPerimeter.CreateFace()
                    For i = 1 To 4
                        Select Case i
                            Case 1
                                x = 1
                                yCoord = 1
                                y1 = 0
                            Case 2
                                x = 1
                                yCoord = 0
                                y1 = 0
                            Case 3
                                x = 0
                                yCoord = 0
                                y1 = 0
                            Case 4
                                x = 0
                                yCoord = 1
                                y1 = 0
                        End Select
                        myPolygon.AddCoordinate(x, yCoord, y1)
                    Next
                End With
            ElseIf myCardinal = "Ceiling" Then
                newSurface = myIEzone.AddSurface
                With newSurface
                    .altitude = myAltitude
                    .altitudeRange = 0
                    .area = AreaAdjust
                    .inclination = 0
                    .type = tdeSurfaceTypes.Null
                    .orientation = 1
                    .reversed = 0
                    .planHydraulicDiameter = 0
                    If PhaseChange = True Then .buildingElement = PCMBE
                    .zone = myIEzone
                End With
                ' The same square as the floor, with its corners in the opposite order.
                With IERoom.AddSurface
                    .zoneSurface = newSurface
                    .area = newSurface.area
                    .CreatePerimeter()
                    Dim myPolygon As TBD.Polygon = .GetPerimeter.CreateFace()
                    For i = 1 To 4
                        Select Case i
                            Case 1
                                x = 0
                                yCoord = 1
                                y1 = 0
                            Case 2
                                x = 0
                                yCoord = 0
                                y1 = 0
                            Case 3
                                x = 1
                                yCoord = 0
                                y1 = 0
                            Case 4
                                x = 1
                                yCoord = 1
                                y1 = 0
                        End Select
                        myPolygon.AddCoordinate(x, yCoord, y1)
                    Next
                End With
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets a PCM zone's floor area from its floor surfaces, and its volume from its first
    ''' surface's area times the PCM's spaceHeight1, for both the zone and its first room.
    ''' </summary>
    Public Sub correctFlrAreaZoneVol(ByVal zone As TBD.zone, ByVal mypcm As libTDE.tdePCM)

        Dim mysurf As TBD.zoneSurface
        Dim y As Long

        Dim ZoneSurfaces As New Collection
        y = 0
        Do While Not zone.GetSurface(y) Is Nothing
            ZoneSurfaces.Add(zone.GetSurface(y), CStr(y))
            y = y + 1
        Loop

        Dim surfaceObject As Object
        For Each surfaceObject In ZoneSurfaces
            ' Floor surfaces add to the stored floor area, which is 0 for a zone just created.
            ' Example: an exposed wall of area 10 with spaceHeight1 0.01 has only the filler
            ' floor, of area 0.06079, so floor area is 0.06079 and volume is 10 × 0.01 = 0.1.
            If surfaceObject.inclination = 180 Then
                zone.floorArea = (zone.floorArea + surfaceObject.area)
                zone.GetRoom(0).floorArea = zone.floorArea
                ' Volume uses the zone's first surface, the first one the create functions added,
                ' not the floor area.
                zone.volume = (zone.GetSurface(0).area * mypcm.spaceHeight1)
                zone.GetRoom(0).volume = (zone.GetSurface(0).area * mypcm.spaceHeight1)
            End If
        Next

        ' With no floor area at all, the floor area is estimated from the first surface with the
        ' same factor used for filler area.
        If zone.floorArea = 0 Then
            zone.floorArea = (zone.GetSurface(0).area * 0.006079)
            zone.GetRoom(0).floorArea = zone.floorArea
            zone.volume = (zone.GetSurface(0).area * mypcm.spaceHeight1)
            zone.GetRoom(0).volume = (zone.GetSurface(0).area * mypcm.spaceHeight1)
        End If
    End Sub

    ''' <summary>
    ''' Returns a colour channel value from 0 to 254: Rnd is below 1, so Int(Rnd × 255) is at most
    ''' 254. Randomize reseeds from the system timer on every call.
    ''' </summary>
    Public Function RandomNum() As Long
        Dim rand As Long

        Randomize()
        rand = CLng(Int((Rnd() * 255)))
        Return rand
    End Function

    ''' <summary>
    ''' Reconciles the built flags with the building. Each PCM is examined only while
    ''' builtPCMCollection is empty, so once one PCM has been added, the rest are skipped. An
    ''' examined PCM counts as built when both its inner and outer element GUIDs are present; it is
    ''' then added and flagged, otherwise flagged unbuilt, and the TDE data is saved. The result is
    ''' True when a PCM was added, or when an examined PCM's "_Inner" or "_Outer" construction
    ''' exists.
    ''' </summary>
    Public Function checkBuildStatus() As Boolean

        Dim cbs As Boolean = False

        Dim pcm As libTDE.tdePCM
        updateTBDBECol()
        For Each pcm In myTDEDoc.PCMCollection
            If builtPCMCollection.Count = 0 Then
                If pcm.built = True Then
                    Dim innerbefound As Boolean = False
                    Dim outerbefound As Boolean = False
                    For Each BE As Object In myTBDBECollection
                        If BE.guid = pcm.innerBEGuid Then
                            innerbefound = True
                        End If
                        If BE.guid = pcm.outerBEGuid Then
                            outerbefound = True
                        End If
                    Next
                    If innerbefound = True Then
                        If outerbefound = True Then
                            builtPCMCollection.Add(pcm)
                            cbs = True
                        Else
                            pcm.built = False
                            myTDEData.Save()
                        End If
                    Else
                        pcm.built = False
                        myTDEData.Save()
                    End If
                Else
                    Dim innerbefound As Boolean = False
                    Dim outerbefound As Boolean = False
                    For Each BE As Object In myTBDBECollection
                        If BE.guid = pcm.innerBEGuid Then
                            innerbefound = True
                        End If
                        If BE.guid = pcm.outerBEGuid Then
                            outerbefound = True
                        End If
                    Next
                    If innerbefound = True Then
                        If outerbefound = True Then
                            builtPCMCollection.Add(pcm)
                            pcm.built = True
                            cbs = True
                            myTDEData.Save()
                        Else
                            pcm.built = False
                            myTDEData.Save()
                        End If
                    Else
                        pcm.built = False
                        myTDEData.Save()
                    End If
                End If

                ' Split constructions alone also make the result True, even when the elements are
                ' gone.
                updateTBDConCollection()
                For Each con As TBD.Construction In myTBDConCollection
                    If con.name = pcm.displayName & "_Inner" Then
                        cbs = True
                    End If
                    If con.name = pcm.displayName & "_Outer" Then
                        cbs = True
                    End If
                Next
            End If
        Next

        Return cbs

    End Function

    ''' <summary>
    ''' Returns False when any zone is marked -4, that is, when the building already holds PCM
    ''' zones.
    ''' </summary>
    Public Function CanRestore(ByVal myBuilding As TBD.Building) As Boolean

        CanRestore = True
        Dim i As Long = 0
        Do While Not myBuilding.GetZone(i) Is Nothing
            If myBuilding.GetZone(i).fixedConvectionCoefficient = -4 Then
                CanRestore = False
                Exit Do
            End If
            i = i + 1
        Loop
    End Function

    ''' <summary>
    ''' Uses the same wait-and-pump pattern as BuildPCMzones. No RunWorkerCompleted handler is
    ''' attached, so an exception in the worker leaves no entry in the error list.
    ''' </summary>
    Public Sub deleteUnusedTBDBEs()
        theExplorerForm.ShowProgress("Finalising tbd...")
        delUnusedTBDBEsThread = New System.ComponentModel.BackgroundWorker
        delUnusedTBDBEsThread.RunWorkerAsync()
        Do While delUnusedTBDBEsThread.IsBusy
            System.Windows.Forms.Application.DoEvents()
        Loop
        theExplorerForm.HideProgress()
    End Sub

    Private Sub delUnusedTBDBEsThread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles delUnusedTBDBEsThread.DoWork
        'removes any remaining duplicate be's that are still in the original tbd construction and their replacements are used.
        updateTBDBECol()
        ' Starts from all elements and strikes off each one used by any zone surface; what remains
        ' is unused.
        updateZonesCol()
        For Each zone As TBD.zone In myTBDZoneCollection
            ' Stops early once every element has been found in use.
            If myTBDBECollection.Count = 0 Then Exit For
            Dim y As Long = 0
            Do While Not zone.GetSurface(y) Is Nothing
                Dim z As TBD.buildingElement = zone.GetSurface(y).buildingElement
                If myTBDBECollection.Contains(z.GUID) Then
                    myTBDBECollection.Remove(z.GUID)
                End If
                y = y + 1
            Loop
        Next
        For Each tbdBe As TBD.buildingElement In myTBDBECollection
            ' Among unused elements, outer and central ones are marked for deletion. So is an
            ' unused element that is a PCM's inner element when that inner element is no longer
            ' the PCM's original element, meaning innerBEGuid differs from guid.
            If Right(tbdBe.name, 6) = "_Outer" Then
                tbdBe.markDelete = True
            End If
            If Right(tbdBe.name, 8) = "_Central" Then
                tbdBe.markDelete = True
            End If
            If myTDEDoc.PCMCollection.Count <> 0 Then
                For Each pcm As libTDE.tdePCM In myTDEDoc.PCMCollection
                    If pcm.guid <> pcm.innerBEGuid Then                     'only search for inner version of original element
                        If pcm.innerBEGuid = tbdBe.GUID Then
                            tbdBe.markDelete = True
                        End If
                    End If
                Next
            End If
        Next
        ' Deletion happens once, for all marked elements together.
        myBuilding.DeleteMarkedBuildingElements()
    End Sub

    ''' <summary>
    ''' Uses the same wait-and-pump pattern, also without a completion handler.
    ''' </summary>
    Public Sub correctTBDBuildingElements()
        theExplorerForm.ShowProgress("Finalising tbd...")
        correctTBDBEsThread = New System.ComponentModel.BackgroundWorker
        correctTBDBEsThread.RunWorkerAsync()
        Do While correctTBDBEsThread.IsBusy
            System.Windows.Forms.Application.DoEvents()
        Loop
        theExplorerForm.HideProgress()
    End Sub

    ''' <summary>
    ''' Finishing pass for PCMs whose original element still serves as the inner element but also
    ''' sits on surfaces that got no PCM zone. Such an element is restored under the PCM's display
    ''' name with its splitConName construction. A new "_Inner" element takes over in the PCM zones,
    ''' and the PCM record's innerBEGuid is moved to it and saved.
    ''' </summary>
    Private Sub correctTBDBEsThread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles correctTBDBEsThread.DoWork

        Dim mySurfaces As New Collection
        updateZonesCol()
        For Each zone As TBD.zone In myTBDZoneCollection
            ' PCM zones are left out of the first scan.
            If zone.fixedConvectionCoefficient = -4 Then
                myTBDZoneCollection.Remove(zone.GUID)
            End If
        Next
        For Each zone As TBD.zone In myTBDZoneCollection
            Dim y As Long = 0
            Do While Not zone.GetSurface(y) Is Nothing
                Dim mySurf As TBD.zoneSurface = zone.GetSurface(y)
                Dim temptdeBE As TBD.buildingElement = zone.GetSurface(y).buildingElement
                Dim beFound As Boolean = True
                For Each pcm As libTDE.tdePCM In myTDEDoc.PCMCollection
                    If temptdeBE.GUID = pcm.guid Then
                        ' Only PCMs whose inner element is still the original, with guid equal to
                        ' innerBEGuid, are considered.
                        If pcm.guid = pcm.innerBEGuid Then
                            ' Elements are collected for ground surfaces, and for exposed and null
                            ' surfaces when the PCM has two positions; these are the cases the
                            ' build left without a PCM zone.
                            Select Case mySurf.type
                                Case tdeSurfaceTypes.Ground
                                    ' Each element is collected once; the check also keeps Add
                                    ' from throwing on a duplicate GUID key.
                                    For Each candBE As Object In mySurfaces
                                        If candBE.guid = temptdeBE.GUID Then
                                            beFound = False
                                        End If
                                    Next
                                    If beFound = True Then
                                        mySurfaces.Add(temptdeBE, temptdeBE.GUID)
                                    End If
                                Case tdeSurfaceTypes.Null
                                    If pcm.twoInsertionPoints Then
                                        For Each candBE As Object In mySurfaces
                                            If candBE.guid = temptdeBE.GUID Then
                                                beFound = False
                                            End If
                                        Next
                                        If beFound = True Then
                                            mySurfaces.Add(temptdeBE, temptdeBE.GUID)
                                        End If
                                    End If
                                Case tdeSurfaceTypes.Exposed
                                    If pcm.twoInsertionPoints Then
                                        For Each candBE As Object In mySurfaces
                                            If candBE.guid = temptdeBE.GUID Then
                                                beFound = False
                                            End If
                                        Next
                                        If beFound = True Then
                                            mySurfaces.Add(temptdeBE, temptdeBE.GUID)
                                        End If
                                    End If
                            End Select
                            ' The first matching PCM decides.
                            Exit For
                        End If
                    End If
                Next
                y = y + 1
            Loop
        Next

        Dim newBEColl As New ObjectModel.Collection(Of libTDE.tdePCM)
        Dim newTBDBEColl As New Collection
        For Each tbdInnerBE As TBD.buildingElement In mySurfaces
            Dim pcmlayer As libTDE.tdePCM = Nothing
            Dim mynewtbdBE As TBD.buildingElement
            For Each pcm In myTDEDoc.PCMCollection
                If tbdInnerBE.GUID = pcm.guid Then
                    pcmlayer = pcm
                End If
            Next
            ' Restored to the display name, with the construction named by splitConName.
            tbdInnerBE.name = pcmlayer.displayName
            updateTBDConCollection()            'assigns pcm construction to be
            For Each con As Object In myTBDConCollection
                If con.name = pcmlayer.splitConName Then
                    tbdInnerBE.AssignConstruction(con)
                    Exit For
                End If
            Next
            ' New inner element copying description, ghost and ground, given the "_Inner"
            ' construction.
            mynewtbdBE = myBuilding.AddBuildingElement
            With mynewtbdBE
                .colour = RGB(RandomNum, RandomNum, RandomNum)
                .description = tbdInnerBE.description
                .ghost = tbdInnerBE.ghost
                .ground = tbdInnerBE.ground
                .name = pcmlayer.displayName & "_Inner"
                .width = 0
                For Each con As Object In myTBDConCollection
                    If con.name = pcmlayer.displayName & "_Inner" Then
                        .AssignConstruction(con)
                        Exit For
                    End If
                Next
            End With
            newTBDBEColl.Add(mynewtbdBE, mynewtbdBE.GUID)               'adds the new tbd bes to a collection 
            ' The new GUID is recorded on the PCM before saving, and the record is kept in
            ' newBEColl; its guid still names the original element.
            pcmlayer.innerBEGuid = mynewtbdBE.GUID
            mynewtbdBE.GUID = pcmlayer.innerBEGuid
            myTDEData.Save()
            newBEColl.Add(pcmlayer)                                     'adds the pcmlayer copy to a collection
        Next
        updateZonesCol()
        ' The second scan keeps only PCM zones.
        For Each zone As TBD.zone In myTBDZoneCollection
            If zone.fixedConvectionCoefficient <> -4 Then
                myTBDZoneCollection.Remove(zone.GUID)
            End If
        Next
        For Each zone As TBD.zone In myTBDZoneCollection
            Dim z As Long = 0
            Dim mySurLoc As TBD.zoneSurface
            Dim mySurfaces1 As New Collection
            Do Until zone.GetSurface(z) Is Nothing
                mySurLoc = zone.GetSurface(z)                               'collects all surfaces
                mySurfaces1.Add(mySurLoc, CStr(z))
                z = z + 1
            Loop
            For Each surf As TBD.zoneSurface In mySurfaces1
                For Each pcm As libTDE.tdePCM In newBEColl
                    ' PCM-zone surfaces still on the original element switch to the new inner
                    ' element, found through the innerBEGuid just stored. Interior floors and
                    ' walls pass it on to their linked surface as well.
                    If surf.buildingElement.GUID = pcm.guid Then
                        Dim myTBDBe As TBD.buildingElement = newTBDBEColl.Item(pcm.innerBEGuid)
                        surf.buildingElement = myTBDBe                                                  'asign the new tbd tbd bes
                        Select Case surf.type
                            Case tdeSurfaceTypes.InteriorFloor, tdeSurfaceTypes.InteriorWall
                                surf.linkSurface.buildingElement = myTBDBe
                        End Select
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Drops every PCM record whose guid matches no building element, also removing its entry from
    ''' PCMBECollection by that guid, then saves the TDE data.
    ''' </summary>
    Public Sub correctPCMData()

        ' Records are collected first and removed afterwards, because removing from PCMCollection
        ' while enumerating it would throw.
        Dim pcmToDelete As New ObjectModel.Collection(Of libTDE.tdePCM)
        updateTBDBECol()
        For Each pcm As libTDE.tdePCM In myTDEDoc.PCMCollection
            Dim bfound As Boolean = False
            For Each be As Object In myTBDBECollection
                If pcm.guid = be.guid Then
                    bfound = True
                    Exit For
                End If
            Next
            If bfound = False Then
                pcmToDelete.Add(pcm)
            End If
        Next
        For Each pcm As libTDE.tdePCM In pcmToDelete
            ' PCMBECollection is searched only when it is not empty, and the entry is removed by
            ' its guid key once an element with that guid is found.
            If PCMBECollection.Count <> 0 Then
                For Each be As TBD.buildingElement In PCMBECollection
                    If be.guid = pcm.guid Then
                        PCMBECollection.Remove(pcm.guid)
                        Exit For
                    End If
                Next
            End If
            myTDEDoc.PCMCollection.Remove(pcm)
        Next
        myTDEData.Save()
    End Sub

End Module
