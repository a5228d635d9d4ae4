Imports EDSLResource
Imports ExcelResource
Imports GlobalResource.My.Resources
Imports Message = EDSL.Message
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Text.RegularExpressions

Partial Public Class Building

    Public Sub CalcBuildingAlpha(tbdBuilding As TBD.Building, buildType As BuildFileType, mySourceSet As SourceSet)

        Dim tbdZone As TBD.zone
        Dim tbdZoneSurface As TBD.zoneSurface
        Dim tbdElement As TBD.buildingElement
        Dim tbdConstruction As TBD.Construction
        Dim tbdLinkSurface As TBD.zoneSurface
        Dim cValues As Object
        Dim tbdSystemMult As Integer = 1
        Dim fabricHeatLoss As Single = 0
        Dim totalWPerK As Single = 0
        Dim totalRoofFabWK As Single = 0

        Dim z As Integer = 0
        tbdZone = tbdBuilding.GetZone(z)
        While tbdZone IsNot Nothing
            ' tbdSystemMult is 1 unless a TPDx zone with a system is found for this GUID.
            tbdSystemMult = 1
            Dim tpdxZone = TPDxSource.ZoneByGUID(tbdZone.GUID)

            If tpdxZone IsNot Nothing Then
                If tpdxZone.System IsNot Nothing Then
                    tbdSystemMult = tpdxZone.System.Multiplicity
                Else
                    tbdSystemMult = 1
                End If
            End If

            'exclude the unexposed zones
            If Not tbdZone.facadeLength = -1 And Not tbdZone.fixedConvectionCoefficient = -4 Then

                Dim s As Integer = 0
                tbdZoneSurface = tbdZone.GetSurface(s)
                While tbdZoneSurface IsNot Nothing

                    Dim roofToLinkSurface As Boolean = False

                    tbdLinkSurface = tbdZoneSurface.linkSurface
                    ' A surface linked to a zone with facadeLength -1 is treated as a roof
                    ' whatever its own type, so it joins the area and U-value totals below.
                    If tbdLinkSurface IsNot Nothing AndAlso tbdLinkSurface.zone.facadeLength = -1 Then
                        roofToLinkSurface = True
                    End If

                    If tbdZoneSurface.type = TBD.SurfaceType.stRoof Or roofToLinkSurface = True Then
                        'Surface is identified as a roof surface

                        tbdElement = tbdZoneSurface.buildingElement

                        'NOT a GHOST surface  
                        If Not tbdElement.ghost Then
                            tbdConstruction = tbdElement.GetConstruction
                            cValues = tbdConstruction.GetUValue
                            ' fabricHeatLoss collects internal area and totalWPerK collects
                            ' external area, both scaled by the system multiplicity. Despite the
                            ' names, both are areas in m².
                            fabricHeatLoss += tbdZoneSurface.internalArea * tbdSystemMult
                            totalWPerK += (tbdZoneSurface.area * tbdSystemMult)
                            ' At 70° or more the roof is handled as vertical, and light
                            ' constructions then read U-value index 1 instead of 2. Heavy
                            ' constructions read index 7 either way.
                            If tbdZoneSurface.inclination >= 70 Then
                                'vertical roof
                                If tbdConstruction.type = TBD.ConstructionTypes.ctLight Then
                                    'light
                                    totalRoofFabWK += tbdZoneSurface.area * cValues(1) * tbdSystemMult
                                Else
                                    'heavy
                                    totalRoofFabWK += tbdZoneSurface.area * cValues(7) * tbdSystemMult
                                End If
                            Else
                                'roof is not vertical
                                If tbdConstruction.type = TBD.ConstructionTypes.ctLight Then
                                    totalRoofFabWK += tbdZoneSurface.area * cValues(2) * tbdSystemMult
                                Else
                                    totalRoofFabWK += tbdZoneSurface.area * cValues(7) * tbdSystemMult
                                End If

                            End If
                        End If
                    ElseIf tbdZoneSurface.type = TBD.SurfaceType.stWall Then

                        tbdElement = tbdZoneSurface.buildingElement

                        'NOT a GHOST surface  
                        If Not tbdElement.ghost = -1 Then
                            tbdConstruction = tbdElement.GetConstruction
                            cValues = tbdConstruction.GetUValue
                            fabricHeatLoss += tbdZoneSurface.internalArea * tbdSystemMult
                            totalWPerK += (tbdZoneSurface.area * tbdSystemMult)

                            'walls should always be "well insulated"
                            If tbdConstruction.type = TBD.ConstructionTypes.ctLight Then
                                totalRoofFabWK += tbdZoneSurface.area * cValues(3) * tbdSystemMult
                            Else
                                totalRoofFabWK += tbdZoneSurface.area * cValues(7) * tbdSystemMult
                            End If


                        End If

                    End If

                    s += 1
                    tbdZoneSurface = tbdZone.GetSurface(s)
                End While
            End If

            z += 1
            tbdZone = tbdBuilding.GetZone(z)
        End While

        ' Capping internal area at external area keeps alpha at zero or above.
        If fabricHeatLoss > totalWPerK Then
            fabricHeatLoss = totalWPerK 'can't have fabric heat loss worse than the total
        End If

        Select Case buildType
            Case BuildFileType.Design
                mySourceSet.ActualAreaExt = Math.Round(totalWPerK, 0)
                mySourceSet.ActualWPerK = Math.Round(totalRoofFabWK, 0)
                ' This is the area-weighted mean U-value. For example, 100 m² at 0.2 plus 50 m² at
                ' 0.3 gives 35 W/K, and 35 / 150 = 0.23.
                mySourceSet.ActualWPerM2K = Math.Round(totalRoofFabWK / totalWPerK, 2)
                ' Alpha is 2 × (external − internal) / internal × 100. For example, 1100 m²
                ' external and 1000 m² internal give 2 × 0.1 × 100 = 20. If no surface was
                ' counted, internal is 0 and the Single division gives NaN rather than an
                ' exception.
                mySourceSet.ActualAlpha = Math.Round((2 * ((totalWPerK - fabricHeatLoss) / fabricHeatLoss) * 100), 2)

                ' The 1.15 factor is applied to a value already rounded to 2 places, so the result
                ' is rounded twice. For example, 20.00 becomes 23.00.
                mySourceSet.ActualAlpha = Math.Round(mySourceSet.ActualAlpha * 1.15, 2)
            Case BuildFileType.Notional
                mySourceSet.NotionalAreaExt = Math.Round(totalWPerK, 0)
                mySourceSet.NotionalWPerK = Math.Round(totalRoofFabWK, 0)
                mySourceSet.NotionalWPerM2K = Math.Round(totalRoofFabWK / totalWPerK, 2)
                mySourceSet.NotionalAlpha = Math.Round((2 * ((totalWPerK - fabricHeatLoss) / fabricHeatLoss) * 100), 2)

                mySourceSet.NotionalAlpha = Math.Round(mySourceSet.NotionalAlpha * 1.15, 2)
            Case BuildFileType.Reference
                mySourceSet.ReferenceAreaExt = Math.Round(totalWPerK, 0)
                mySourceSet.ReferenceWPerK = Math.Round(totalRoofFabWK, 0)
                mySourceSet.ReferenceWPerM2K = Math.Round(totalRoofFabWK / totalWPerK, 2)
                mySourceSet.ReferenceAlpha = Math.Round((2 * ((totalWPerK - fabricHeatLoss) / fabricHeatLoss) * 100), 2)

                mySourceSet.ReferenceAlpha = Math.Round(mySourceSet.ReferenceAlpha * 1.15, 2)

        End Select

    End Sub


    Private Sub ICRemoveUnused(ByVal tbdBuilding As TBD.Building, ByVal bgw As BackgroundWorker)
        Dim iErr As Integer = 2054

        Try
            Dim i As Integer
            i = 0
            While Not tbdBuilding.GetIC(i) Is Nothing
                If tbdBuilding.GetIC(i).GetZone(0) Is Nothing Then
                    'IC is not assigned to any zones
                    tbdBuilding.RemoveIC(i)
                    ' RemoveIC shifts the later ICs down one slot. Stepping back means the IC now
                    ' at slot i is checked on the next pass instead of skipped.
                    i -= 1
                End If
                i += 1
            End While

        Catch skipex As Exception
            ' One failure stops all remaining removals. ICs removed up to that point stay removed.
            bgw.ReportProgress(-10, iErr)
        End Try

    End Sub

    Private Sub AdditionalBridging(ByVal tbdBuilding As TBD.Building, ByVal AHTvalue As Single)
        Dim i As Integer
        i = 0
        While Not tbdBuilding.GetConstruction(i) Is Nothing
            Dim tbdCon As TBD.Construction = tbdBuilding.GetConstruction(i)

            With tbdCon
                ' The value is added, not set, so calling this twice adds AHTvalue twice. Every
                ' construction in the building receives it.
                .additionalHeatTransfer = .additionalHeatTransfer + AHTvalue
            End With
            i += 1
        End While

    End Sub

    Private Sub AdjustRooflightUValues(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet, ByVal bgw As BackgroundWorker)
        Dim i = 0
        Dim j = 0
        Dim tbdElement As TBD.buildingElement = Nothing
        Dim tbdZoneSurface As TBD.zoneSurface = Nothing
        Dim tbdFlatElement As TBD.buildingElement = Nothing
        Dim tbdFlatConstruction As TBD.Construction = Nothing
        Dim tbdPitchElement As TBD.buildingElement = Nothing
        Dim tbdPitchConstruction As TBD.Construction = Nothing
        Dim conDict As New Dictionary(Of Object, Object)
        Dim conDict2 As New Dictionary(Of Object, Object)

        For Each myElement As BuildingElement In mySourceSet.BuildingElements
            If myElement.BEType = BuildingElementType.Rooflights Or _
            myElement.BEType = BuildingElementType.RoofWindows Then

                i = 0 'go through all the BRUKL building elements
                While Not tbdBuilding.GetBuildingElement(i) Is Nothing

                    tbdElement = tbdBuilding.GetBuildingElement(i)

                    If tbdElement.GUID = myElement.GUID Then 'found matching rooflight BDFElement
                        j = 1
                        tbdFlatElement = Nothing
                        tbdPitchElement = Nothing

                        ' zoneSurfaces is read from index 1 onward, unlike GetZone and GetSurface,
                        ' which start at 0.
                        While Not tbdElement.zoneSurfaces(j) Is Nothing
                            tbdZoneSurface = tbdElement.zoneSurfaces(j)
                            ' Only an inclination of exactly 0 counts as flat. Values strictly
                            ' between 0 and 90 count as pitched. At 90 or more the surface keeps
                            ' its original element.
                            If tbdZoneSurface.inclination = 0 Then

                                'flat roof U-Value adjustment must be made
                                If tbdFlatElement Is Nothing Then
                                    'add new element
                                    tbdFlatElement = tbdBuilding.AddBuildingElement()
                                    With tbdFlatElement
                                        .name = tbdElement.name & "-rl-flat"
                                        .description = "U-Value adjusted + 0.3W/m2K"
                                        .colour = tbdElement.colour

                                        .width = tbdElement.width
                                        .ground = tbdElement.ground
                                        .ghost = tbdElement.ghost
                                        .BEType = tbdElement.BEType
                                    End With
                                End If
                                'set new element BE for this zonesurface
                                'assumed type, color, etc are same as original building element
                                'and original constuction refers to the original
                                tbdZoneSurface.buildingElement = tbdFlatElement

                                ' The linked surface is moved to the same element so both faces of
                                ' the shared surface use one construction.
                                If Not tbdZoneSurface.linkSurface Is Nothing Then
                                    'need to change link side as well
                                    tbdZoneSurface.linkSurface.buildingElement = tbdFlatElement
                                End If
                            ElseIf 0 < tbdZoneSurface.inclination And 90 > tbdZoneSurface.inclination Then

                                'pitch roof U-value adjustment must be made
                                If tbdPitchElement Is Nothing Then
                                    'add new element
                                    tbdPitchElement = tbdBuilding.AddBuildingElement()
                                    With tbdPitchElement
                                        .name = tbdElement.name & "-rl-pitched"
                                        .description = "U-Value adjusted + 0.2W/m2K"
                                        .colour = tbdElement.colour

                                        .width = tbdElement.width
                                        .ground = tbdElement.ground
                                        .ghost = tbdElement.ghost
                                        .BEType = tbdElement.BEType
                                    End With
                                End If
                                'set new element BE for this zonesurface
                                'assumed type, color, etc are same as original building element
                                'and original constuction refers to the original
                                tbdZoneSurface.buildingElement = tbdPitchElement

                                If Not tbdZoneSurface.linkSurface Is Nothing Then
                                    'need to change link side as well
                                    tbdZoneSurface.linkSurface.buildingElement = tbdPitchElement
                                End If
                            End If
                            j += 1
                        End While

                        'change the construction information for each new flat roof BE
                        If Not tbdFlatElement Is Nothing AndAlso Not tbdElement.GetConstruction Is Nothing Then
                            tbdFlatConstruction = Nothing

                            ' conDict is keyed by the original construction. Rooflight elements
                            ' that share a construction therefore share one adjusted copy, and
                            ' AdjustUValue's search runs once per construction.
                            conDict.TryGetValue(tbdElement.GetConstruction, tbdFlatConstruction)

                            If tbdFlatConstruction Is Nothing Then
                                'no flat roof construction has been created yet, so add one
                                tbdFlatConstruction = tbdBuilding.AddConstruction(tbdElement.GetConstruction)
                                With tbdFlatConstruction
                                    .name = .name & "-rl-flat"
                                End With

                                ' 0.3 W/m²K is added for flat rooflights, against 0.2 for pitched
                                ' ones below.
                                AdjustUValue(tbdFlatConstruction, 0.3)
                                conDict.Add(tbdElement.GetConstruction, tbdFlatConstruction)
                            End If

                            tbdFlatElement.AssignConstruction(tbdFlatConstruction)

                        End If

                        'change the construction information for each new pitched roof BE
                        If Not tbdPitchElement Is Nothing AndAlso Not tbdElement.GetConstruction Is Nothing Then
                            tbdPitchConstruction = Nothing

                            conDict2.TryGetValue(tbdElement.GetConstruction, tbdPitchConstruction)

                            If tbdPitchConstruction Is Nothing Then
                                'no pitched roof construction has been created yet, so add one
                                tbdPitchConstruction = tbdBuilding.AddConstruction(tbdElement.GetConstruction)
                                With tbdPitchConstruction
                                    .name = .name & "-rl-pitched"
                                End With

                                AdjustUValue(tbdPitchConstruction, 0.2)
                                conDict2.Add(tbdElement.GetConstruction, tbdPitchConstruction)
                            End If

                            tbdPitchElement.AssignConstruction(tbdPitchConstruction)

                        End If

                    End If
                    i += 1
                End While


            End If
        Next
    End Sub

    Private Sub AdjustUValue(ByVal tbdCon As TBD.Construction, ByVal sAdjust As Single)
        Dim cValues As Object
        Dim startU As Single
        Dim finalU As Single

        cValues = tbdCon.GetUValue

        ' Light constructions read index 2 and heavy ones read index 7. These are the same indices
        ' CalcBuildingAlpha uses for non-vertical roofs.
        If tbdCon.type = TBD.ConstructionTypes.ctLight Then
            'light
            startU = cValues(2)
            finalU = startU + sAdjust
        Else
            'heavy
            startU = cValues(7)
            finalU = startU + sAdjust
        End If

        Dim searchU As Single

        ' Nothing changes when sAdjust is zero or negative, or when the construction already
        ' carries 149.99 or more of additional heat transfer.
        If finalU > startU AndAlso tbdCon.additionalHeatTransfer < 149.99 Then
            'should always be true, because adjustments are always positive
            '150 is a suitably large AHT change
            searchU = 0
            ' aht counts only the steps taken in this call. The cap therefore limits the amount
            ' added here to about 150 (roughly 15,000 steps of 0.01), not the total held by the
            ' construction.
            Dim aht As Double = 0.01

            Do
                'simply keep increasing AHT until desired value is reached
                tbdCon.additionalHeatTransfer = tbdCon.additionalHeatTransfer + 0.01
                ' GetUValue is re-read after every step, which makes a large adjustment costly. Up
                ' to about 15,000 calls can be made per construction.
                cValues = tbdCon.GetUValue
                If tbdCon.type = TBD.ConstructionTypes.ctLight Then
                    'light
                    searchU = cValues(2)
                Else
                    'heavy
                    searchU = cValues(7)
                End If
                ' The search stops at the first step that reaches the target, so the U-value may
                ' pass it by up to one 0.01 step's effect. For example, a start of 1.80 plus 0.3
                ' stops at the first value of 2.10 or more.
                If searchU >= finalU Then
                    Exit Do
                End If
                aht += 0.01
                If aht > 149.99 Then
                    Exit Do
                End If
            Loop
        End If
    End Sub

#Region "Internal Condition"

    Private Sub ICBySystemType(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet, ByVal bgw As BackgroundWorker)

        Dim iErr As Integer = 2009
        Try
            Dim tbdZone As TBD.zone
            Dim tbdIC As TBD.InternalCondition
            Dim cmbZonei As CombinedZone
            Dim zoneCols As Collection(Of CombinedZone)

            'The algorithm is basically to loop through the internal conditions creating a collection of
            'combined zones.  The combined zones in the collection represent all the unique choices for zonal systems
            'in that IC.  Then, if the count on the collection of combined zones > 1 create the addt'l ICs called
            'st_0-1 st_0-2 ... st_0-{count - 1} for each combined zone in the collection.

            Dim i As Integer = 0
            While Not tbdBuilding.GetIC(i) Is Nothing
                tbdIC = tbdBuilding.GetIC(i)

                zoneCols = New Collection(Of CombinedZone)

                Dim j As Integer = 0
                While Not tbdIC.GetZone(j) Is Nothing
                    iErr = 2009
                    tbdZone = tbdIC.GetZone(j)
                    ' Zones rejected by ZoneOKToImport are never grouped and always stay on the
                    ' original IC.
                    If Not ZoneOKToImport(tbdZone) Then
                        j += 1
                        Continue While
                    End If

                    cmbZonei = New CombinedZone
                    cmbZonei.tpdxZone = TPDxSource.ZoneByGUID(tbdZone.GUID)
                    cmbZonei.ukbrdataZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                    If cmbZonei.tpdxZone Is Nothing Or cmbZonei.ukbrdataZone Is Nothing Then
                        MsgBox("Zone Name '" & tbdZone.Name & "' assigned " & _
                               "to Internal Condition '" & tbdIC.name & _
                               "' not found in zones list.", vbOKOnly, "Error")
                        ' This throw is caught below and reported as progress -10 with iErr. Every
                        ' remaining IC is left unsplit, while splits already made stay in the
                        ' building.
                        Throw New Exception
                    End If

                    iErr = 2010
                    Dim sysFound As Boolean = False 'assume not found
                    For k As Integer = 0 To zoneCols.Count - 1
                        ' -1 marks "no system" or "no regs object". Zones without a system
                        ' therefore form their own group. Zones whose system has no regs object
                        ' are grouped by system type with demand control -1.
                        Dim tpdxSystemTypeI As TPDx2021.tpdxEnums.SystemType = -1
                        Dim tpdxSystemTypeJ As TPDx2021.tpdxEnums.SystemType = -1
                        Dim tpdxDCTypeI As TPDx2021.DemandControlType = -1
                        Dim tpdxDCTypeJ As TPDx2021.DemandControlType = -1

                        If zoneCols(k).tpdxZone.System IsNot Nothing Then
                            tpdxSystemTypeI = zoneCols(k).tpdxZone.System.Type
                            If zoneCols(k).tpdxZone.System.RegsObject IsNot Nothing Then
                                tpdxDCTypeI = CType(zoneCols(k).tpdxZone.System.RegsObject, TPDx2021.BRUKL_System).DemandControlType.Type
                            End If
                        End If
                        If cmbZonei.tpdxZone.System IsNot Nothing Then
                            tpdxSystemTypeJ = cmbZonei.tpdxZone.System.Type
                            If cmbZonei.tpdxZone.System.RegsObject IsNot Nothing Then
                                tpdxDCTypeJ = CType(cmbZonei.tpdxZone.System.RegsObject, TPDx2021.BRUKL_System).DemandControlType.Type
                            End If
                        End If

                        ' Two zones share a group only when both system type and demand-control
                        ' type are equal. The first zone seen in each group is the one kept in
                        ' zoneCols and compared against.
                        If tpdxSystemTypeI = tpdxSystemTypeJ And tpdxDCTypeI = tpdxDCTypeJ Then
                            sysFound = True
                            Exit For
                        End If
                    Next

                    'Have we already got the same system in there?
                    If Not sysFound Then
                        zoneCols.Add(cmbZonei)
                    End If

                    j += 1 'Next child zone
                End While

                iErr = 2010
                'Now create any "additional" ICs required as a result.
                For k As Integer = 0 To zoneCols.Count - 1
                    'If at least one have been created already then add additional ICs
                    If k <> 0 Then
                        Dim newIC As TBD.InternalCondition
                        ' The copy is appended to the building's ICs, so the outer GetIC(i) loop
                        ' reaches it later. It holds zones of one group only, so it is not split
                        ' again. For example, IC "Office" at i = 3 with k = 2 becomes
                        ' "Office_st_3-2".
                        newIC = tbdBuilding.AddIC(tbdIC)
                        newIC.name = newIC.name & "_st_" & i & "-" & k

                        'Leave the original "base" IC assigned to the children zones of
                        'the first element in the zone collection.  Change the child
                        'zones assigned to the original base IC with the list of child zones
                        'from this particular system element in the zone collection increasing the
                        'number with each new IC created.  It is important to note that we use
                        'the original IC's child zone list, but we use the current (possibly altered)
                        'zone assignment state for assigning zones to the "new" ICs.
                        j = 0
                        While Not tbdIC.GetZone(j) Is Nothing
                            tbdZone = tbdIC.GetZone(j)
                            If Not ZoneOKToImport(tbdZone) Then
                                j += 1 'in zoneOKtoImport range but assigned to zone
                                Continue While
                            End If

                            cmbZonei = New CombinedZone
                            cmbZonei.tpdxZone = TPDxSource.ZoneByGUID(tbdZone.GUID)
                            cmbZonei.ukbrdataZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                            If cmbZonei.tpdxZone Is Nothing Or cmbZonei.ukbrdataZone Is Nothing Then
                                MsgBox("Zone Name '" & tbdZone.Name & "' assigned " & _
                                       "to Internal Condition '" & tbdIC.name & _
                                       "' not found in zones list.", vbOKOnly, "Error")
                                iErr = 2009
                                Throw New Exception
                            End If

                            Dim tpdxSystemTypeI As TPDx2021.tpdxEnums.SystemType = -1
                            Dim tpdxSystemTypeJ As TPDx2021.tpdxEnums.SystemType = -1
                            Dim tpdxDCTypeI As TPDx2021.DemandControlType = -1
                            Dim tpdxDCTypeJ As TPDx2021.DemandControlType = -1

                            'If the zone matches the system type and demand control type
                            'of the k-th element in the zone collection
                            'then assign the k-th IC to the j-th zone
                            If zoneCols(k).tpdxZone.System IsNot Nothing Then
                                tpdxSystemTypeJ = zoneCols(k).tpdxZone.System.Type
                                If zoneCols(k).tpdxZone.System.RegsObject IsNot Nothing Then
                                    tpdxDCTypeJ = CType(zoneCols(k).tpdxZone.System.RegsObject, TPDx2021.BRUKL_System).DemandControlType.Type
                                End If
                            End If
                            If cmbZonei.tpdxZone.System IsNot Nothing Then
                                tpdxSystemTypeI = cmbZonei.tpdxZone.System.Type
                                If cmbZonei.tpdxZone.System.RegsObject IsNot Nothing Then
                                    tpdxDCTypeI = CType(cmbZonei.tpdxZone.System.RegsObject, TPDx2021.BRUKL_System).DemandControlType.Type
                                End If
                            End If

                            If tpdxSystemTypeI = tpdxSystemTypeJ And tpdxDCTypeI = tpdxDCTypeJ Then
                                ' The loop ends only because AssignIC(tbdIC, False) takes the zone
                                ' off tbdIC's list. Index j then holds the following zone. If the
                                ' zone stayed on the list, this While would match it again
                                ' forever.
                                tbdZone.AssignIC(newIC, True)
                                'Don't forget to reassign the orginal (system 0) ic and move on to the next zone
                                'so that we don't inadvertently try to reassign a zone off the original ic
                                tbdZone.AssignIC(tbdIC, False)
                                'j-th zone has been reassigned, so don't advance/increment j
                            Else
                                j += 1 'Zone not reassigned, advance j to next zone
                                Continue While
                            End If
                        End While

                    End If
                Next
                i += 1 'Next Internal Condition
            End While

        Catch skipex As Exception
            bgw.ReportProgress(-10, iErr)
        End Try

    End Sub

    Private Sub ICByDaylightStrategy(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet, _
        ByVal comparer As Func(Of Zone, Zone, Boolean))

        'The algorithm is basically to loop through the internal conditions creating a collection of
        'zones.  The zones in the collection represent all the unique daylight strategies
        'in that IC.  Then, if the count on the collection of zones > 1 create the addt'l ICs called
        'ds_0-1 ds_0-2 ... ds_0-{count - 1} for each zone in the collection.

        Dim i As Integer
        Dim j As Integer
        Dim tbdIC As TBD.InternalCondition
        Dim tbdNewIC As TBD.InternalCondition
        Dim tbdZone As TBD.zone
        Dim zoneCols As Collection(Of Zone)

        i = 0
        While Not tbdBuilding.GetIC(i) Is Nothing
            tbdIC = tbdBuilding.GetIC(i)

            zoneCols = New Collection(Of Zone)

            j = 0
            While Not tbdIC.GetZone(j) Is Nothing 'Start of Zone Search in Internal Condition[i]
                tbdZone = tbdIC.GetZone(j)
                If Not ZoneOKToImport(tbdZone) Then
                    j += 1
                    Continue While
                End If

                Dim ukbrdataZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                ' This exception is not caught in this method and reaches the caller. ICs already
                ' split before it stay split.
                If ukbrdataZone Is Nothing Then Throw New Exception(String.Format("Zone Name '{0}' assigned to Internal Condition '{1}' not found in generator zones list.", tbdZone.name, tbdIC.name))

                Dim found As Boolean = False 'assume not found
                For k As Integer = 0 To zoneCols.Count - 1
                    ' The grouping assumes the comparer behaves as an equality. If it does not, a
                    ' zone may be moved to a different IC than the group it was counted in.
                    If comparer(zoneCols(k), ukbrdataZone) Then
                        found = True
                        Exit For
                    End If
                Next

                'Have we already got the same strategy in there?
                If Not found Then zoneCols.Add(ukbrdataZone)

                j += 1
            End While

            'Now create any "additional" ICs required as a result.
            For k As Integer = 0 To zoneCols.Count - 1
                'If at least one have been created already then add additional ICs
                If k <> 0 Then
                    tbdNewIC = tbdBuilding.AddIC(tbdIC)
                    ' For example, IC "Lab" at i = 5 with k = 1 becomes "Lab_ds_5-1".
                    tbdNewIC.name = tbdNewIC.name & "_ds_" & i & "-" & k

                    'Leave the original "base" IC assigned to the children zones of
                    'the first element in the zone collection.  Change the child
                    'zones assigned to the original base IC with the list of child zones
                    'from this particular element in the zone collection increasing the
                    'number with each new IC created.  It is important to note that we use
                    'the original IC's child zone list, but we use the current (possibly altered)
                    'zone assignment state for assigning zones to the "new" ICs.
                    j = 0
                    While Not tbdIC.GetZone(j) Is Nothing 'Start of Zone Search in Internal Condition[i]
                        tbdZone = tbdIC.GetZone(j)
                        If Not ZoneOKToImport(tbdZone) Then
                            j += 1 'in zoneOKtoImport range but assigned to zone
                            Continue While
                        End If

                        Dim ukbrdataZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                        If ukbrdataZone Is Nothing Then Throw New Exception(String.Format("Zone Name '{0}' assigned to Internal Condition '{1}' not found in generator zones list.", tbdZone.name, tbdIC.name))

                        'If the zone matches the k-th element in the zone collection
                        'then assign the k-th IC to the j-th zone
                        Dim found As Boolean = False 'reinit found
                        ' Only group k is tested here. Zones matching earlier groups were already
                        ' moved off tbdIC or belong to group 0, which stays on the original IC.
                        If comparer(zoneCols(k), ukbrdataZone) Then found = True

                        If found Then
                            tbdZone.AssignIC(tbdNewIC, True)
                            'Don't foget to reassign the original (first) ic and move on to the next zone
                            'so that we don't inadvertently try to reassign a zone off the original ic
                            tbdZone.AssignIC(tbdIC, False)
                            'j-th zone has been reassigned, so don't increment j
                        Else
                            j += 1 'no match found, so we should try looking at the next zone
                            Continue While
                        End If
                    End While
                End If
            Next

            zoneCols = Nothing 'Clean Up
            i += 1
        End While
    End Sub

    Private Sub SetDFTBDValues(ByVal tbdBuilding As TBD.Building, ByVal buildType As BuildFileType, ByVal mySourceSet As SourceSet, ByVal bgw As BackgroundWorker)

        Dim iErr As Integer = 2015

        Try
            Dim tbdZone As TBD.zone
            Dim myTBDZone As Zone

            Dim i As Integer
            i = 0
            While Not tbdBuilding.GetZone(i) Is Nothing
                tbdZone = tbdBuilding.GetZone(i)
                myTBDZone = mySourceSet.ZoneByGUID(tbdZone.GUID)

                ' Zones without a matching source-set zone keep whatever daylight factor they
                ' already have.
                If Not myTBDZone Is Nothing Then


                    Select Case buildType
                        Case Is = BuildFileType.Design
                            iErr = 2015
                            If myTBDZone.CurrentLights.DaylightControl = DaylightControlType.PhotocellDimming _
                                Or myTBDZone.CurrentLights.DaylightControl = DaylightControlType.PhotocellOnOff Then
                                'IF photocell control then enhance by 1.75 unless light at rear
                                If myTBDZone.CurrentLights.bBackSpaceSensor = True Then
                                    ' Whenever bUserDaylightFactor is set, the user figure
                                    ' replaces the design figure in every Design branch, including
                                    ' before the 1.75 factor.
                                    If myTBDZone.CurrentLights.bUserDaylightFactor = True Then
                                        tbdZone.daylightFactor = CSng(myTBDZone.CurrentLights.UserDaylightFactor)
                                    Else
                                        tbdZone.daylightFactor = CSng(myTBDZone.CurrentLights.DesignDaylightFactor)
                                    End If
                                Else
                                    If myTBDZone.CurrentLights.bUserDaylightFactor = True Then
                                        tbdZone.daylightFactor = CSng(myTBDZone.CurrentLights.UserDaylightFactor * 1.75)
                                    Else
                                        tbdZone.daylightFactor = CSng(myTBDZone.CurrentLights.DesignDaylightFactor * 1.75)
                                    End If
                                End If
                            Else
                                If myTBDZone.CurrentLights.bUserDaylightFactor = True Then
                                    tbdZone.daylightFactor = CSng(myTBDZone.CurrentLights.UserDaylightFactor)
                                Else
                                    tbdZone.daylightFactor = CSng(myTBDZone.CurrentLights.DesignDaylightFactor)
                                End If
                            End If
                        Case Is = BuildFileType.Notional
                            iErr = 2016
                            ' Every zone that is not roof-lit is scaled by 1.75. For example, a
                            ' notional factor of 2.0 becomes 3.5.
                            If myTBDZone.TopLitSideLit <> LitType.Roof_Lit Then
                                tbdZone.daylightFactor = CSng(myTBDZone.CurrentLights.NotionalDaylightFactor * 1.75)
                            Else
                                tbdZone.daylightFactor = CSng(myTBDZone.CurrentLights.NotionalDaylightFactor)
                            End If
                        Case Is = BuildFileType.Reference
                            iErr = 2017
                            ' Reference zones take the reference factor unscaled, whatever their
                            ' lighting controls.
                            tbdZone.daylightFactor = CSng(myTBDZone.CurrentLights.ReferenceDaylightFactor)
                    End Select
                End If

                i += 1
            End While

        Catch skipex As Exception
            ' One failure stops the remaining zones. iErr 2015, 2016 or 2017 identifies the build
            ' type being processed.
            bgw.ReportProgress(-10, iErr)
        End Try

    End Sub
    Private Sub ICAdjustLightingGain(ByVal tbdBuilding As TBD.Building, ByVal tbdType As BuildFileType,
                                     ByVal mySourceSet As SourceSet, ByVal bgw As BackgroundWorker)
        Dim iErr As Integer = 2018

        Try
            Dim IC As TBD.InternalCondition
            Dim tbdZone As TBD.zone
            Dim myZone As Zone
            Dim i As Integer
            i = 0
            While Not tbdBuilding.GetIC(i) Is Nothing
                IC = tbdBuilding.GetIC(i)
                ' Only the IC's first zone supplies the lighting data, and the result is set on
                ' the IC shared by all its zones. It fits each zone only when the IC's zones share
                ' that data. ICs with no zones are skipped.
                If Not IC.GetZone(0) Is Nothing Then
                    tbdZone = IC.GetZone(0)
                    myZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                    ' If the first zone is not in the source set, the IC is left unchanged even
                    ' when its other zones are.
                    If Not myZone Is Nothing Then

                        iErr = 2018
                        SetLightingFunction(myZone, IC, tbdType)

                    End If
                End If

                i += 1
            End While

        Catch skipex As Exception
            ' One failure stops the remaining ICs. Those already adjusted keep their new lighting
            ' settings.
            bgw.ReportProgress(-10, iErr)
        End Try

    End Sub
#End Region

End Class
