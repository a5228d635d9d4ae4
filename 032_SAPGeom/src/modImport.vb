''' <summary>
''' Reads a TBD building model into the module-level collections that drive the SAP survey and the
''' element keyring. InitialLoad copies zone groups and zones into myZGData and myZoneData.
''' UpdateKeyring walks the surfaces of each dwelling's zones to build or refresh myElementKeyRing
''' with U values and kappa, and it looks zones up in the myZoneData that InitialLoad fills.
''' ImportEverything reorders each dwelling's zone GUIDs, creates mySurveyData, then runs the
''' survey, key correction and glazing steps in that order, stopping when ErrorState is set.
''' CalculateStoreyLevels gives each storey a floor level and a vertical index, and every step reads
''' the building through myTBDDoc.
''' </summary>
Module modImport

#Region "Subs and functions"

    ''' <summary>
    ''' Sets each storey's Level to the mean, over its zones, of each zone's lowest surface
    ''' altitude, then numbers the storeys upward by Level. Only storeys whose VerticalIndex is
    ''' already -1 are numbered; any other index is left as it is.
    ''' </summary>
    Sub CalculateStoreyLevels()

        Dim Building As TBD.Building = myTBDDoc.Building
        Dim myVert As Integer
        Dim sucessFlag As Boolean

        'set each storey's level to the mean floor level of its zones
        For Each Storey As clsSurveyStorey In myStoreyData
            Dim iZoneCount As Integer
            Dim fLevelSum As Single
            iZoneCount = 0
            fLevelSum = 0
            For Each zoneGUID As String In Storey.GUIDs
                Dim fLowest As Single
                Dim curZone As TBD.zone
                ' 999999 is the starting minimum, so a zone with no surfaces adds 999999 itself to
                ' the sum.
                fLowest = 999999
                curZone = Building.FindZone(zoneGUID)
                Dim iSurface As Integer = 0
                ' Surfaces are read by index until GetSurface returns Nothing, so the first
                ' missing index ends the scan.
                While curZone.GetSurface(iSurface) IsNot Nothing
                    Dim curSurface As TBD.zoneSurface = curZone.GetSurface(iSurface)
                    If curSurface.altitude < fLowest Then
                        fLowest = curSurface.altitude
                    End If
                    iSurface += 1
                End While
                iZoneCount += 1
                fLevelSum += fLowest
            Next
            ' Example: zones with lowest altitudes 3.0 and 3.2 give a Level of 3.1. A storey with
            ' no GUIDs divides 0 by 0 in Single, which gives NaN rather than an exception.
            Storey.Level = fLevelSum / iZoneCount
        Next

        'numb the storeys with a unique vertical index, starting from the bottom storey
        myVert = 0
        ' Each pass picks the lowest unnumbered storey and gives it the next index, and the pass
        ' that finds none ends the loop. With n unnumbered storeys the loop therefore runs n+1
        ' passes.
        sucessFlag = True
        While sucessFlag
            sucessFlag = False
            Dim lWorkingStorey As clsSurveyStorey = Nothing
            Dim fWorkingLevel As Single = 999999
            For Each Storey As clsSurveyStorey In myStoreyData
                'Sure, but could use a linear sort function as the lucky number of storeys is  likely to be low. Actually, what will suffice here is to sort them as they come in.
                If Storey.VerticalIndex = -1 Then
                    sucessFlag = True
                    ' The first unnumbered storey is always taken as the candidate. A strictly
                    ' lower Level replaces it, so on a tie the storey met first wins, and a NaN
                    ' candidate is replaced by any non-NaN level. Because comparisons with NaN are
                    ' false, a NaN storey never displaces a number and gets the highest indices.
                    ' Example: levels NaN, 6, 0 give 0 the index 0, 6 the index 1 and NaN the
                    ' index 2.
                    If lWorkingStorey Is Nothing OrElse Storey.Level < fWorkingLevel OrElse (Single.IsNaN(fWorkingLevel) AndAlso Not Single.IsNaN(Storey.Level)) Then
                        fWorkingLevel = Storey.Level
                        lWorkingStorey = Storey
                    End If
                End If
            Next

            'Ok, that's the lowest unindexed. Give it next available index.
            If sucessFlag Then
                lWorkingStorey.VerticalIndex = myVert
                myVert = myVert + 1
            End If
        End While

    End Sub

    ''' <summary>
    ''' Creates a new mySurveyData, so dwellings from any earlier run are dropped. Each ErrorState
    ''' check below stops the chain before the later steps run.
    ''' </summary>
    Sub ImportEverything()


        'create SAP survey
        mySurveyData = New Collection


        'put each dwelling's zone GUIDs into the order of the zones in the TBD
        For Each Dwelling As clsSurveyDwelling In myDwellingData
            Dim myZoneGUIDs As New Collection
            Dim iZone As Integer = 0
            ' Dwelling.GUIDs is used as a keyed collection: matched GUIDs are removed by key and
            ' gathered in TBD zone order. The scan stops early once every GUID has been matched.
            While myTBDDoc.Building.GetZone(iZone) IsNot Nothing AndAlso Dwelling.GUIDs.Count > 0
                Dim thisGUID As String
                thisGUID = myTBDDoc.Building.GetZone(iZone).GUID
                If Dwelling.GUIDs.Contains(thisGUID) Then
                    Dwelling.GUIDs.Remove(thisGUID)
                    myZoneGUIDs.Add(thisGUID, thisGUID)
                End If
                iZone += 1
            End While
            ' Matched GUIDs are appended after any that matched no zone. Example: GUIDs {C, X, A}
            ' with zones A, B, C leave {X}, then A and C are appended, giving {X, A, C}.
            For Each thisGUID As String In myZoneGUIDs
                Dwelling.GUIDs.Add(thisGUID, thisGUID)
            Next
        Next

        ' ConductDwellingSurvey must run before CompileGlazingElements, because that step reads
        ' the dwellings and zones added here to mySurveyData.
        ConductDwellingSurvey()
        If ErrorState Then Exit Sub
        UpdateProg(7)
        CorrectSurfaceOrientations()
        UpdateProg(8)
        CorrectGlazedKeys()
        If ErrorState Then Exit Sub
        UpdateProg(9)
        CompileGlazingElements()
        UpdateProg(10)

    End Sub

    ''' <summary>
    ''' For each element key whose building element has a type 2 construction, remaps SAPType 32 to
    ''' 13 and 33 to 14. SAPTypes 12 to 15 and 91 are left unchanged.
    ''' </summary>
    Sub CorrectGlazedKeys()

        For Each Element As clsElementKey In myElementKeyRing
            Dim currentBE As TBD.buildingElement = Nothing
            Dim iBE As Integer = 0
            ' A linear search finds the building element with the key's GUID. Keys with no
            ' matching element, or whose element has no construction, are skipped.
            While myTBDDoc.Building.GetBuildingElement(iBE) IsNot Nothing
                If myTBDDoc.Building.GetBuildingElement(iBE).GUID = Element.GUID Then
                    currentBE = myTBDDoc.Building.GetBuildingElement(iBE)
                    Exit While
                End If
                iBE += 1
            End While
            If currentBE Is Nothing Then Continue For
            If currentBE.GetConstruction Is Nothing Then Continue For
            If currentBE.GetConstruction.type = 2 Then
                Select Case Element.SAPType
                    Case 12, 13, 14, 15
                        'do nothing;
                    Case 91
                        'combined glazing. not sure how to handle this.
                    Case 32
                        Element.SAPType = 13
                    Case 33
                        Element.SAPType = 14
                    Case Else
                        ' Any other SAPType on a type 2 construction reports an error naming the
                        ' element and returns at once, so the keys after it are not examined.
                        ErrorAndExit("Unexpected transparent construction in element """ & Element.Name & """.")
                        Exit Sub
                End Select
            End If
        Next

    End Sub

    ''' <summary>
    ''' Collects the distinct pane and frame construction names used by surveyed windows and glazed
    ''' surfaces, then copies U and G values onto them from TBD constructions of the same name.
    ''' myGlazElements is only appended to here, so names found by an earlier call are kept and not
    ''' added again.
    ''' </summary>
    Sub CompileGlazingElements()

        For Each Dwelling As clsSurveyDwelling In mySurveyData
            For Each Zone As clsSurveyZone In Dwelling.Zones
                For Each Window As clsSurveyWindow In Zone.Windows
                    Dim Found As Boolean
                    Found = False
                    ' The name lookup keeps myGlazElements free of duplicate names. The same check
                    ' repeats for the frame name and for each qualifying surface below.
                    For Each Element As clsGlazingElement In myGlazElements
                        If Element.Name = Window.PaneConstructionName Then
                            Found = True
                            Exit For
                        End If

                    Next

                    If Not Found Then
                        Dim NewGlass As New clsGlazingElement
                        NewGlass.Name = Window.PaneConstructionName
                        myGlazElements.Add(NewGlass)
                    End If

                    Found = False
                    For Each Element As clsGlazingElement In myGlazElements
                        If Element.Name = Window.FrameConstructionName Then
                            Found = True
                            Exit For
                        End If

                    Next

                    If Not Found Then
                        Dim NewFrame As New clsGlazingElement
                        NewFrame.Name = Window.FrameConstructionName
                        myGlazElements.Add(NewFrame)
                    End If

                Next
                'get the transparent stuff
                For Each Surface As clsSurveySurface In Zone.Surfaces
                    ' Surfaces qualify by the suffix of their secondary building element name,
                    ' compared case-insensitively, so "Bay-PANE" counts as a pane. The glazing
                    ' element, however, is named after the secondary construction.
                    If LCase(Right(Surface.SecondaryBEName, 5)) = "-pane" Then
                        Dim Found As Boolean
                        Found = False
                        For Each Element As clsGlazingElement In myGlazElements

                            If Element.Name = Surface.SecondaryConsName Then
                                Found = True
                                Exit For
                            End If

                        Next

                        If Not Found Then
                            Dim NewGlass As New clsGlazingElement
                            NewGlass.Name = Surface.SecondaryConsName
                            myGlazElements.Add(NewGlass)
                        End If

                    ElseIf LCase(Right(Surface.SecondaryBEName, 6)) = "-frame" Then

                        Dim Found As Boolean
                        Found = False
                        For Each Element As clsGlazingElement In myGlazElements

                            If Element.Name = Surface.SecondaryConsName Then
                                Found = True
                                Exit For
                            End If

                        Next

                        If Not Found Then
                            Dim NewFrame As New clsGlazingElement
                            NewFrame.Name = Surface.SecondaryConsName
                            myGlazElements.Add(NewFrame)
                        End If
                    End If
                Next
            Next
        Next

        'fetch U and G values for any glazed or transparent constructions in TBD

        Dim iConst As Integer = 0
        ' Every TBD construction is read by index until GetConstruction returns Nothing. A
        ' construction whose name matches no glazing element changes nothing.
        While myTBDDoc.Building.GetConstruction(iConst) IsNot Nothing
            Dim myConst As TBD.Construction
            Dim myConstName As String
            myConst = myTBDDoc.Building.GetConstruction(iConst)
            myConstName = myConst.name
            For Each glazElement As clsGlazingElement In myGlazElements
                If glazElement.Name = myConstName Then
                    ' Type 1 constructions give only a U value, from GetUValue(1). Others give
                    ' GetUValue(7) and a G value from GetGlazingValues(6). Glazing elements that
                    ' match no construction keep their defaults.
                    If myConst.type = 1 Then
                        glazElement.UValue = CSng(myConst.GetUValue(1))
                    Else
                        glazElement.UValue = CSng(myConst.GetUValue(7))
                        glazElement.GValue = CSng(myConst.GetGlazingValues(6))
                    End If
                    ' Names are unique in myGlazElements, so stopping at the first match loses
                    ' nothing. A later construction with the same name overwrites the values.
                    Exit For
                End If
            Next
            iConst += 1
        End While

    End Sub

    ''' <summary>
    ''' Rebuilds myZGData and myZoneData from the TBD building. Each zone group is copied by name
    ''' and type, and each zone except those with fixedConvectionCoefficient -1 becomes a clsTBDZone
    ''' with IsUsed False.
    ''' </summary>
    Sub InitialLoad()
        Dim Building As TBD.Building = myTBDDoc.Building
        Dim curZone As TBD.zone = Nothing
        Dim iCounter As Integer = 0
        'We once thought a useful ZG might be zg type 789, or "SWA Zones". However, we'll never import it without specifying the ZG string.

        'import all zone groups
        myZGData = New Collection
        While Building.GetZoneGroup(iCounter) IsNot Nothing
            Dim curZG As TBD.ZoneGroup
            Dim thisIbexZG As clsTBDZG
            curZG = Building.GetZoneGroup(iCounter)
            thisIbexZG = New clsTBDZG
            thisIbexZG.Name = curZG.name
            thisIbexZG.ZGType = curZG.type
            myZGData.Add(thisIbexZG)
            iCounter += 1
        End While


        'import all zones
        myZoneData = New Collection
        iCounter = 0
        While Building.GetZone(iCounter) IsNot Nothing
            curZone = Building.GetZone(iCounter)
            ' Zones with -1 are left out of myZoneData altogether; UpdateKeyring tests the same
            ' marker on zones linked to pane surfaces.
            If curZone.fixedConvectionCoefficient = -1 Then
                iCounter += 1
                Continue While
            End If
            Dim thisIBEXZone As New clsTBDZone
            thisIBEXZone.Name = curZone.name
            thisIBEXZone.GUID = curZone.GUID
            thisIBEXZone.IsUsed = False
            'Assume the first ZG of type 789 is appropriate, in the absence of other data.
            Dim iCounter2 As Integer = 0
            ' The first zone group of type 789, if any, is added ahead of the zone's own groups.
            ' With none, control reaches the same label through the jump after the loop.
            For Each ZG As clsTBDZG In myZGData
                If ZG.ZGType <> 789 Then Continue For
                thisIBEXZone.ZoneGroups.Add(ZG)
                GoTo FirstZGDone_KEEP
            Next
            GoTo FirstZGDone_KEEP

FirstZGDone_KEEP:

            ' The zone's own groups are matched to imported ones by name, taking the first match.
            ' A group with no match is skipped and the next index is tried.
            While curZone.GetZoneGroup(iCounter2) IsNot Nothing
                'find the imported ZG matching this zone group.
                For Each ZG As clsTBDZG In myZGData
                    If ZG.Name = curZone.GetZoneGroup(iCounter2).name Then
                        thisIBEXZone.ZoneGroups.Add(ZG)
                        GoTo FoundCorrespondingZG
                    End If
                Next
                'ZG not found - just allow it to silently fail at the moment.

FoundCorrespondingZG:

                iCounter2 += 1
            End While

            myZoneData.Add(thisIBEXZone)
            iCounter += 1
        End While

    End Sub

    ''' <summary>
    ''' Refreshes myElementKeyRing from the surfaces of each zone in each dwelling. Keys are first
    ''' marked unused; then each non-ghost building element met is either matched by GUID to an
    ''' existing key or added as a new key, with U values and kappa taken from its construction.
    ''' </summary>
    Sub UpdateKeyring()

        Dim Start As Boolean

        Start = True
        Dim Building As TBD.Building = myTBDDoc.Building
        Dim curZone As TBD.zone = Nothing
        Dim curBE As TBD.buildingElement = Nothing
        ' Resetting IsUsed means that afterwards only keys for elements met on a dwelling surface
        ' are True.
        For Each key As clsElementKey In myElementKeyRing
            key.IsUsed = False
        Next

        Dim workingZone As clsTBDZone = Nothing
        For Each surveyDwelling As clsSurveyDwelling In myDwellingData
            For Each Guid As String In surveyDwelling.GUIDs
                'obtain correct tbd zone for this guid
                'yawn; because we didn't do this before.
                For Each candidateZone As clsTBDZone In myZoneData
                    If candidateZone.GUID = Guid Then
                        workingZone = candidateZone
                        GoTo FoundZone
                    End If
                Next

FoundZone:

                curZone = Building.FindZone(Guid)

                'parse over surfaces. Find the lowest z value and call this the floor
                Dim j As Integer = 0
                While curZone.GetSurface(j) IsNot Nothing
                    ' LowestZ is updated before the ghost and name checks, so every surface, ghost
                    ' or not, counts toward the zone's lowest point.
                    If curZone.GetSurface(j).altitude < workingZone.LowestZ Then
                        workingZone.LowestZ = curZone.GetSurface(j).altitude
                    End If
                    If curZone.GetSurface(j).buildingElement.ghost <> 0 Then
                        j += 1
                        Continue While
                    End If

                    curBE = curZone.GetSurface(j).buildingElement
                    Dim workingName As String
                    workingName = curBE.name


                    ' This suffix test is case-sensitive, unlike the one in
                    ' CompileGlazingElements, so a name ending in "-FRAME" goes on to the key
                    ' logic.
                    If Right(workingName, 6) = "-frame" Then
                        'should be handled elsewhere as a glazing element
                        j += 1
                        Continue While
                    End If
                    ' A pane surface is keyed only when it is type 1, or when it is type 3 and its
                    ' linked surface's zone carries the -1 marker. In both cases the "-pane"
                    ' suffix is cut off, so "Lounge Window-pane" becomes "Lounge Window". Other
                    ' pane surfaces are skipped.
                    If Right(workingName, 5) = "-pane" Then

                        If curZone.GetSurface(j).type = 1 Then
                            'Window
                            'We're ONLY interested in windows in external walls (which aren't glazing ELEMENTS, as opposed to comprising a construction) through this routine.
                            'Therefore, if a pane is aadjacent to outside, it isn't our bag.
                            'Trim the name down to just the window name though. We want to avoid thinking there are two windows because one is called
                            workingName = Trim(Left(workingName, workingName.Length - 5))

                        ElseIf curZone.GetSurface(j).type = 3 Then
                            'handle these specially.
                            'But first check that we've not been *given* the primary.
                            Dim candidateZone As TBD.zone = curZone.GetSurface(j).linkSurface.zone
                            If candidateZone.fixedConvectionCoefficient = -1 Then
                                workingName = Trim(Left(workingName, workingName.Length - 5))
                            Else
                                j += 1
                                Continue While
                            End If
                        Else
                            'import when encountered in the course of analyzing glazed constructions
                            '"/"s probably best analyzed via glazed constructions, planar external constructions or BESPOKE constructions.
                            j += 1
                            Continue While
                        End If
                    End If


                    'is the surface alredy in the keyring?
                    Dim isNewElement As Boolean
                    isNewElement = True
                    ' A GUID already in the keyring is marked used and renamed. Its U and kappa
                    ' values are captured only when KappaValue is -2; otherwise the search stops
                    ' there.
                    For Each thisKey As clsElementKey In myElementKeyRing
                        If curBE.GUID = thisKey.GUID Then
                            'mark it as found
                            thisKey.IsUsed = True
                            isNewElement = False
                            thisKey.Name = workingName
                            If thisKey.KappaValue <> -2 Then Exit For
                            'capture the construction name
                            'For non-glazed things this is easy: just add a "thingy" to the IBEXelement 
                            'For glazed things 'ure talk aboot doublein
                            Dim workingC As TBD.Construction
                            workingC = Nothing
                            ' Any exception from GetConstruction is swallowed and treated like a
                            ' missing construction, which sets U and kappa to -1.
                            Try
                                workingC = curBE.GetConstruction
                            Catch ex As Exception
                            End Try

                            If workingC Is Nothing Then
                                thisKey.UValue = -1
                                thisKey.KappaValue = -1
                                Exit For
                            End If
                            thisKey.ConstructionName = workingC.name

                            ' For type 1 constructions the key's SAPType picks the U-value
                            ' indices: 31 uses 3 and 6, 33 uses 2 and 5, and the rest use 1 and 4.
                            ' Other types take GetUValue(7), with GetGlazingValues(6) as the
                            ' internal value.
                            If workingC.type = 1 Then

                                Select Case thisKey.SAPType
                                    Case 31
                                        'Specific-spec existing wall type
                                        thisKey.UValue = CSng(workingC.GetUValue(3))
                                        thisKey.UValueInternal = CSng(workingC.GetUValue(6))
                                    Case 33
                                        'curtain wall
                                        thisKey.UValue = CSng(workingC.GetUValue(2))
                                        thisKey.UValueInternal = CSng(workingC.GetUValue(5))
                                    Case Else
                                        thisKey.UValue = CSng(workingC.GetUValue(1))
                                        thisKey.UValueInternal = CSng(workingC.GetUValue(4))
                                End Select
                            Else
                                'glazed
                                thisKey.UValue = CSng(workingC.GetUValue(7))
                                thisKey.UValueInternal = CSng(workingC.GetGlazingValues(6))
                            End If

                            Dim fTotalK As Single = 0
                            Dim iMaterial As Integer = 1
                            Dim curMaterial As TBD.material = Nothing

                            ' Materials are indexed from 1 until materials returns Nothing. Each
                            ' non-blind layer adds density × specific heat × width. Example: 2000
                            ' × 1000 × 0.1 = 200000, so kappa is 200 after dividing by 1000. That
                            ' is kJ/m²K when the inputs are in kg/m³, J/kgK and m.
                            While workingC.materials(iMaterial) IsNot Nothing
                                curMaterial = workingC.materials(iMaterial)
                                If curMaterial.isBlind = 0 Then
                                    fTotalK += curMaterial.density * curMaterial.specificHeat * workingC.materialWidth(iMaterial)
                                End If
                                iMaterial += 1
                            End While
                            thisKey.KappaValue = fTotalK / 1000
                            Exit For
                        End If
                    Next

                    ' A GUID not yet in the keyring gets a new key, named with the possibly
                    ' trimmed surface name and typed from the element's BEType.
                    If isNewElement Then

                        'fill in some things
                        Dim element As New clsElementKey
                        element.GUID = curBE.GUID
                        element.IsUsed = True
                        element.Name = workingName
                        element.TBDType = curBE.BEType

                        ' A BEType of 0 is replaced by a guess from keywords in the lower-cased
                        ' name. The cases are tried in order and the first that holds wins, so
                        ' "window" is caught by "win" before "wall", and "roof window" gets 13
                        ' through the inner roof test. A name with none of the keywords stays 0.
                        If element.TBDType = 0 Then
                            'This hasn't been handled: set element properties using education-and-ghoss
                            'Simplest test first: if other key phrases are found
                            Dim lowerName As String = workingName.ToLower()
                            Select Case True
                                Case lowerName.Contains("win"), lowerName.Contains("pane")
                                    Select Case True
                                        Case lowerName.Contains("int")
                                            element.TBDType = 12
                                        Case lowerName.Contains("roof")
                                            element.TBDType = 13
                                        Case lowerName.Contains("disp")
                                            element.TBDType = 12
                                        Case Else
                                            element.TBDType = 12
                                    End Select
                                Case lowerName.Contains("door")
                                    Select Case True
                                        Case lowerName.Contains("veh")
                                            element.TBDType = 20
                                        ' "ent" matches names such as "entrance door"; any other
                                        ' door not marked "veh" also gets 14.
                                        Case lowerName.Contains("ent")
                                            element.TBDType = 14
                                        Case Else
                                            element.TBDType = 14
                                    End Select
                                Case lowerName.Contains("wall")
                                    Select Case True
                                        Case lowerName.Contains("ext")
                                            element.TBDType = 2
                                        Case lowerName.Contains("int"), lowerName.Contains("/")
                                            element.TBDType = 1
                                        Case lowerName.Contains("curt"), lowerName.Contains("glass"), lowerName.Contains("glaz"), lowerName.Contains("glz")
                                            element.TBDType = 16
                                        Case Else
                                            element.TBDType = 2
                                    End Select
                                Case lowerName.Contains("floor")
                                    ' Start is always True here, so this test holds exactly when
                                    ' the name contains "/". For example, "floor/ceiling" gives 4
                                    ' and "ground floor" gives 19.
                                    If Start = lowerName.Contains("/") Then
                                        element.TBDType = 4
                                    Else
                                        element.TBDType = 19
                                    End If
                                Case lowerName.Contains("ground")
                                    element.TBDType = 19
                                    'Roofs are very difficult to classify.
                                Case lowerName.Contains("light") AndAlso (lowerName.Contains("roof") OrElse lowerName.Contains("sky"))
                                    element.TBDType = 13
                                Case lowerName.Contains("roof"), lowerName.Contains("ceiling")
                                    element.TBDType = 3
                                Case lowerName.Contains("fixed"), lowerName.Contains("open"), lowerName.Contains("glaz"), lowerName.Contains("glz"), lowerName.Contains("glass")
                                    Select Case True
                                        Case lowerName.Contains("int")
                                            element.TBDType = 12
                                        Case lowerName.Contains("roof")
                                            element.TBDType = 13
                                        Case Else
                                            element.TBDType = 12
                                    End Select
                                Case lowerName.Contains("frame")
                                    element.TBDType = 12
                                Case lowerName.Contains("single"), lowerName.Contains("double"), lowerName.Contains("dbl"), lowerName.Contains("sgl")
                                    element.TBDType = 12

                            End Select

                        End If


                        ' GuessSAPType runs after TBDType is settled, so a keyword-guessed TBDType
                        ' feeds into the SAPType that picks the U-value indices below.
                        element.GuessSAPType()

                        'try to capture the k value while we're here.

                        'capture the construction name
                        'For non-glazed things this is easy: just add a "thingy" to the IBEXelement 
                        'For glazed things 'ure talk aboot doublein
                        Dim workingCKEY As TBD.Construction
                        workingCKEY = Nothing
                        Try
                            workingCKEY = curBE.GetConstruction
                        Catch ex As Exception
                        End Try

                        ' As for existing keys, a missing or failing construction sets U and kappa
                        ' to -1. Otherwise kappa uses the same non-blind layer sum.
                        If workingCKEY Is Nothing Then
                            element.UValue = -1
                            element.KappaValue = -1
                        Else
                            ' For a type 1 construction, the SAPType set by GuessSAPType above picks
                            ' which U-values are read: 31 reads 3 and 6, 33 reads 2 and 5, and any
                            ' other reads 1 and 4. Other types read the glazed values.
                            If workingCKEY.type <> 1 Then
                                'glazed
                                element.UValue = CSng(workingCKEY.GetUValue(7))
                                element.UValueInternal = CSng(workingCKEY.GetGlazingValues(6))
                            Else
                            Select Case element.SAPType
                                Case 31
                                    'Specific-spec existing wall type
                                    element.UValue = CSng(workingCKEY.GetUValue(3))
                                    element.UValueInternal = CSng(workingCKEY.GetUValue(6))
                                Case 33
                                    'curtain wall
                                    element.UValue = CSng(workingCKEY.GetUValue(2))
                                    element.UValueInternal = CSng(workingCKEY.GetUValue(5))
                                Case Else
                                    element.UValue = CSng(workingCKEY.GetUValue(1))
                                    element.UValueInternal = CSng(workingCKEY.GetUValue(4))
                            End Select
                            End If

                            Dim fTotalK As Single = 0
                            Dim iMaterial As Integer = 1
                            Dim curMaterial As TBD.material = Nothing

                            While workingCKEY.materials(iMaterial) IsNot Nothing
                                curMaterial = workingCKEY.materials(iMaterial)
                                If curMaterial.isBlind = 0 Then
                                    fTotalK += curMaterial.density * curMaterial.specificHeat * workingCKEY.materialWidth(iMaterial)
                                End If
                                iMaterial += 1
                            End While
                            element.KappaValue = fTotalK / 1000
                        End If


                        ' The key is added at once, so later surfaces of the same building element
                        ' find it in the loop above instead of adding another.
                        myElementKeyRing.Add(element)
                    End If

                    j += 1
                End While

            Next
        Next

    End Sub

    ''' <summary>
    ''' Builds mySurveyData from myDwellingData. Each dwelling gets a new survey dwelling with its
    ''' name, description and cold area, and each of its zone GUIDs gets a clsSurveyZone filled by
    ''' ConductZoneSurvey.
    ''' </summary>
    Sub ConductDwellingSurvey()

        Dim Building As TBD.Building = myTBDDoc.Building
        Dim curZone As clsSurveyZone = Nothing

        For Each Dwelling As clsSurveyDwelling In myDwellingData

            Dim myIbexDwelling As New clsSurveyDwelling
            'assume that each dwelling has one name, description and coldarea:
            myIbexDwelling.Name = Dwelling.Name
            myIbexDwelling.Description = Dwelling.Description
            myIbexDwelling.ColdArea = Dwelling.ColdArea
            ' The dwelling is added before its zones, so one stopped by ErrorState stays in
            ' mySurveyData holding only the zones finished so far.
            mySurveyData.Add(myIbexDwelling)

            For Each guid As String In Dwelling.GUIDs
                If ErrorState Then Exit Sub
                Dim myTBDzone As TBD.zone
                myTBDzone = Building.FindZone(guid)
                curZone = New clsSurveyZone
                ' A zone is marked as living area only when its GUID is among myLivingGUIDs;
                ' otherwise LivingArea keeps its default.
                If myLivingGUIDs.Contains(guid) Then
                    curZone.LivingArea = True
                End If
                ' The dwelling name is passed with the TBD zone and the new survey zone. The zone
                ' is added only if ErrorState is still clear afterwards.
                ConductZoneSurvey(myTBDzone, curZone, myIbexDwelling.Name)
                If ErrorState Then Exit Sub
                myIbexDwelling.Zones.Add(curZone)
            Next
        Next

    End Sub

#End Region

End Module
