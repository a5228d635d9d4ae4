' Turns the building model's constructions and zones into objects appended to the collections
' under PM.IDF. ReadConstructionData walks every construction. Opaque ones become lists of
' material layers, which may be split into thinner pieces. All other types become alternating pane
' and gas layers. Every layer is de-duplicated by its cleaned name. ReadZoneAndSurfaceData walks
' zones, then rooms, then room surfaces, classifies each surface with a RoomSurfaceGuide, and
' emits zones, heat-transfer surfaces, fenestration and internal masses. Both subs pass names
' through HandlePunc, so the construction names that surfaces refer to match the ones stored by
' ReadConstructionData.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Runtime.InteropServices

Partial Module modLoadTBD


    ''' <summary>
    ''' Builds one clsIDFConstruction per construction, stopping at the first index for which
    ''' GetConstruction returns Nothing. A construction holds only layer names. The layer objects
    ''' themselves go into the shared materials, Panes and WindowGases lists, and those lists grow
    ''' across all constructions.
    ''' </summary>
    Public Sub ReadConstructionData(ByVal PM As clsProjectManager)

        Dim ConIndex As Long
        Dim ConNode As TBD.Construction
        Dim IDFCon As clsIDFConstruction
        Dim TBDMat As TBD.material

        Dim i As Long, n As Long
        Dim w As Long
        Dim k As Integer

        ConIndex = 0
        i = 0
        n = 0
        Dim TBDBuilding As TBD.Building = PM.TBD.Building

        While Not TBDBuilding.GetConstruction(ConIndex) Is Nothing
            ConNode = TBDBuilding.GetConstruction(ConIndex)
            IDFCon = New clsIDFConstruction
            With IDFCon
                .Name = HandlePunc(ConNode.name)
                .IsUsed = True
                i = 1
                n = 0
                ' Only the opaque type takes the material path; every other construction type is
                ' treated as glazing and marked IsGlass.
                If ConNode.type = TBD.ConstructionTypes.ltCONSTR_OPAQUE Then

                    ' Layer indexes start at 1, and the loop stops at the first index that returns
                    ' Nothing.
                    While Not ConNode.materials(i) Is Nothing
                        TBDMat = ConNode.materials(i)
                        Dim IDFMat As New clsIDFMaterial
                        IDFMat.Name = HandlePunc(TBDMat.name)

                        ' Layers are matched on the cleaned name alone. The first layer seen with
                        ' a given name fixes that material's thickness and properties, and every
                        ' later layer with the same name only adds name references to its
                        ' construction.
                        For w = 0 To PM.IDF.materials.Count - 1
                            If (PM.IDF.materials.Item(w).Name = IDFMat.Name) Then
                                .MaterialName.Add(IDFMat.Name)
                                n += 1
                                ' A thick layer is repeated in as many pieces as the split below
                                ' would give it.
                                IDFMat.Thickness = ConNode.materialWidth(i)
                                If IDFMat.Thickness <= 0 Then IDFMat.Thickness = TBDMat.width
                                ' Layers whose material type is 4 are never split. This matches
                                ' the branch below that gives that type a resistance instead of a
                                ' conductivity.
                                If SplitThickMaterialLayers AndAlso TBDMat.type <> 4 AndAlso IDFMat.Thickness > 0.5 Then
                                    ' k is the smallest piece count, starting at 2, that brings
                                    ' each piece to 0.3 or less. For example, 0.9 gives k = 3 and
                                    ' 0.6 gives k = 2.
                                    k = 2
                                    While IDFMat.Thickness / k > 0.3
                                        k += 1
                                    End While
                                    While k > 1
                                        .MaterialName.Add(IDFMat.Name)
                                        n += 1
                                        k -= 1
                                    End While
                                End If
                                i += 1
                                GoTo SkipThisLayer
                            End If
                        Next w

                        ' When the construction gives no positive width for this layer, the
                        ' material's own width is used instead.
                        IDFMat.Thickness = ConNode.materialWidth(i)
                        If IDFMat.Thickness <= 0 Then IDFMat.Thickness = TBDMat.width
                        IDFMat.Conductivity = TBDMat.conductivity
                        IDFMat.Density = TBDMat.density
                        IDFMat.SpecificHeat = TBDMat.specificHeat
                        IDFMat.ThermalAbs = TBDMat.externalEmissivity

                        'Solar absorptance is what is neither reflected nor transmitted
                        IDFMat.SolarAbs = 1
                        ' Example: a reflectance of 0.3 and a transmittance of 0.1 leave a solar
                        ' absorptance of 0.6.
                        IDFMat.SolarAbs = IDFMat.SolarAbs - TBDMat.externalSolarReflectance
                        IDFMat.SolarAbs = IDFMat.SolarAbs - TBDMat.solarTransmittance
                        'Visible absorptance is what is neither reflected nor transmitted
                        IDFMat.VisibleAbs = 1
                        IDFMat.VisibleAbs = IDFMat.VisibleAbs - TBDMat.externalLightReflectance
                        IDFMat.VisibleAbs = IDFMat.VisibleAbs - TBDMat.lightTransmittance
                        If (TBDMat.type = 4) Then
                            IDFMat.IsAirGap = True
                            ' A type-4 layer is stored as an air gap, and its thermal resistance
                            ' comes from the material's convection coefficient plus a fixed term
                            ' rather than from conductivity.
                            IDFMat.ThermResist = 1 / (TBDMat.convectionCoefficient + 4.205834518581818)
                        Else

                            'If material is thicker than usual, see if we can reduce condtion solution
                            If SplitThickMaterialLayers AndAlso IDFMat.Thickness > 0.5 Then
                                ' This uses the same piece count as the repeated-layer branch
                                ' above, so a reused name is expanded the same number of times as
                                ' the first occurrence.
                                k = 2
                                While IDFMat.Thickness / k > 0.3
                                    k += 1
                                End While
                                IDFMat.Thickness /= k

                                For w = 1 To k - 1
                                    .MaterialName.Add(IDFMat.Name)
                                    n += 1
                                Next w

                                ' Each split is logged together with the material name, the
                                ' construction name and the piece count.
                                modMisc.AddCommentToLogFile(PM, modMisc.FmtStr("FMT_MaterialSplit", IDFMat.Name, IDFCon.Name, CStr(k)))
                            End If

                        End If

                        .MaterialName.Add(IDFMat.Name)
                        n += 1
                        PM.IDF.materials.Add(IDFMat)
                        i += 1
SkipThisLayer:
                    End While
                Else
                    .IsGlass = True

                    While Not ConNode.materials(i) Is Nothing
                        TBDMat = ConNode.materials(i)
                        ' Because indexes start at 1, odd layers are panes and even layers are
                        ' gases. Layer 1 is a pane, layer 2 a gas, layer 3 a pane, and so on.
                        If i Mod 2 = 0 Then
                            'Gas Layers
                            Dim IDFgap As New clsIDFWindowGas
                            IDFgap.Name = HandlePunc(TBDMat.name)

                            ' Gases are de-duplicated by cleaned name, the same way opaque
                            ' materials are.
                            For w = 0 To PM.IDF.WindowGases.Count - 1
                                If (PM.IDF.WindowGases.Item(w).Name = IDFgap.Name) Then
                                    .MaterialName.Add(IDFgap.Name)
                                    i += 1
                                    GoTo SkipThisWindowLayer
                                End If
                            Next w
                            ' A new gas layer takes only its width from the source material.
                            IDFgap.Thickness = TBDMat.width

                            .MaterialName.Add(IDFgap.Name)
                            PM.IDF.WindowGases.Add(IDFgap)
                        Else
                            'Pane Layers
                            Dim IDFPane As New clsIDFPane
                            IDFPane.Name = HandlePunc(TBDMat.name)

                            ' Panes are de-duplicated by cleaned name, so the first pane seen with
                            ' a name fixes its optical data.
                            For w = 0 To PM.IDF.Panes.Count - 1
                                If (PM.IDF.Panes.Item(w).Name = IDFPane.Name) Then
                                    .MaterialName.Add(IDFPane.Name)
                                    i += 1
                                    GoTo SkipThisWindowLayer
                                End If
                            Next w
                            IDFPane.Thickness = TBDMat.width

                            ' "Front" values are taken from the material's external side and
                            ' "Back" values from its internal side.
                            IDFPane.SolarTrans = TBDMat.solarTransmittance
                            IDFPane.FrontSolarRefl = TBDMat.externalSolarReflectance
                            IDFPane.BackSolarRefl = TBDMat.internalSolarReflectance
                            IDFPane.VisTrans = TBDMat.lightTransmittance
                            IDFPane.FrontVisRefl = TBDMat.externalLightReflectance
                            IDFPane.BackVisRefl = TBDMat.internalLightReflectance
                            IDFPane.FrontIREmiss = TBDMat.externalEmissivity
                            IDFPane.BackIREmiss = TBDMat.internalEmissivity
                            IDFPane.Conductivity = TBDMat.conductivity

                            .MaterialName.Add(IDFPane.Name)
                            PM.IDF.Panes.Add(IDFPane)
                        End If
                        i += 1
SkipThisWindowLayer:
                    End While
                End If


                ' These construction-level values are copied for opaque and glazed constructions
                ' alike.
                .ExtraExportDataConductance = ConNode.conductance
                .ExtraExportDataExtEmissivity = ConNode.externalEmissivity
                .ExtraExportDataExtSolarAbs = ConNode.externalSolarAbsorptanceExtSurf

            End With
            PM.IDF.Constructions.Add(IDFCon)
            ConIndex += 1
        End While

    End Sub


    ''' <summary>
    ''' Emits zones, surfaces, fenestration and internal masses by walking each zone's rooms and
    ''' room surfaces. zeroBEpath selects which building supplies the zones. Floor area and volume
    ''' always come from PM.TBD's own building, matched zone by zone by index. When a separate file
    ''' is read, that file is deleted once the sub finishes.
    ''' </summary>
    Public Sub ReadZoneAndSurfaceData(ByVal PM As clsProjectManager, ByVal zeroBEpath As String)

        Dim ZOneIndex As Long, RmIndex As Long, RsrfIndex As Long
        Dim FenIndex As Long, SurfIndex As Long
        Dim ZoneCount As Long
        Dim IDFZone As clsIDFZone

        Dim doc As TBD.TBDDocument
        Dim RmPtr As TBD.room
        Dim Rsrfptr As TBD.RoomSurface
        Dim RoomSurfTrack As modExtraClasses.RoomSurfaceGuide
        Dim vh As clsIDFVertexHolder
        Dim x As Long
        Dim IDFSurf As clsIDFSurface
        Dim IDFGlass As clsIDFFenestrationSurface
        Dim SurfName As String
        Dim ZSurf As TBD.zoneSurface
        Dim MyLoc As TBD.zone
        Dim PercComp0 As Integer = 0
        Dim PercComp1 As Integer = 0
        Dim NewPerc0 As Integer
        Dim NewPerc1 As Integer

        ZOneIndex = 0
        RmIndex = 0
        RsrfIndex = 0
        FenIndex = 0
        SurfIndex = 0

        Dim OtherBuilding As TBD.Building
        Dim ThisBuilding As TBD.Building = PM.TBD.Building
        Dim OtherZone As TBD.zone
        doc = Nothing

        Try
        ' The literal "NO" means no second file is used, so both building references point at the
        ' same building.
        If zeroBEpath = "NO" Then
            OtherBuilding = PM.TBD.Building
        Else
            doc = New TBD.TBDDocument
            ' The file is opened read-only and then closed, released and deleted in the Finally
            ' block, even when an exception occurs.
            doc.openReadOnly(zeroBEpath)
            OtherBuilding = doc.Building
        End If

        While Not OtherBuilding.GetZone(ZOneIndex) Is Nothing
            ZOneIndex += 1
            ZoneCount = ZOneIndex
        End While
        ZOneIndex = 0

        While Not OtherBuilding.GetZone(ZOneIndex) Is Nothing

            OtherZone = OtherBuilding.GetZone(ZOneIndex)
            ' Zones are paired by position. If the GUIDs at the same index differ, error 5024 is
            ' raised.
            MyLoc = ThisBuilding.GetZone(ZOneIndex)
            If Not OtherZone.GUID = MyLoc.GUID Then ErrorOhHeckExport(PM, "5024")

            'We wouldn't be here if these were taken care of elsewhere
            If OtherZone.fixedConvectionCoefficient = -1 Then
                AddCommentToLogFile(PM, FmtStr("FMT_ExternalZoneOmitted", OtherZone.name))
                ZOneIndex += 1
            Else

                IDFZone = New clsIDFZone
                ' Area and volume come from this building's zone, while the name and GUID come
                ' from the other building. The GUID stored in OurDescription is what linked
                ' ceilings later use as their boundary object name.
                IDFZone.Area = MyLoc.floorArea
                IDFZone.Name = HandlePunc(OtherZone.name)
                IDFZone.OurDescription = OtherZone.GUID
                IDFZone.Volume = MyLoc.volume
                PM.IDF.Zones.Add(IDFZone)


                'These are the TBD's surface pointers
                RmIndex = 0
                'Look for candidates for each room in each zone
                While Not OtherZone.GetRoom(RmIndex) Is Nothing
                    'TBD information should  open "Rooms" file
                    RmPtr = OtherZone.GetRoom(RmIndex)
                    'Initialize the roomSurfaact class array
                    RsrfIndex = 0
                    ' A fresh guide is made per room, so every index stored in it is a
                    ' room-surface index within this room only.
                    RoomSurfTrack = New modExtraClasses.RoomSurfaceGuide
                    Dim HowManySurfaces As Long = 0
                    ' Size ends as the highest surface index found, and stays 0 when the room has
                    ' no surfaces.
                    While Not RmPtr.GetSurface(RsrfIndex) Is Nothing
                        HowManySurfaces = RsrfIndex
                        RsrfIndex += 1
                    End While
                    RoomSurfTrack.Size = HowManySurfaces
                    'Begin the process of passing a roomSurface (object) to a RoomSurfaceGuide (interface)
                    RsrfIndex = 0
                    While Not RmPtr.GetSurface(RsrfIndex) Is Nothing
                        'TBD information comes from rmsurface
                        Rsrfptr = RmPtr.GetSurface(RsrfIndex)

                        vh = New clsIDFVertexHolder
                        'Classes passed BYREF
                        If Rsrfptr.GetPerimeter Is Nothing Then
                            ' A surface without a perimeter is coded "D" and gets no other guide
                            ' data. The second pass skips it.
                            RoomSurfTrack.Code(RsrfIndex) = "D"c
                            RsrfIndex += 1
                        Else
                            vh.CopyTBDPoly(Rsrfptr.GetPerimeter.GetFace) 'Source of unit conversion mess-ups

                            RoomSurfTrack.Code(RsrfIndex) = "X"c
                            RoomSurfTrack.Surf(RsrfIndex) = Rsrfptr
                            'parent is -3 at first
                            RoomSurfTrack.Parent(RsrfIndex) = -3
                            RoomSurfTrack.VH(RsrfIndex) = vh
                            RoomSurfTrack.Holes(RsrfIndex) = 0
                            RoomSurfTrack.AssocFen(RsrfIndex) = 0

                            RoomSurfTrack.Altitude(RsrfIndex) = Rsrfptr.zoneSurface.altitude
                            RoomSurfTrack.GreaterArea(RsrfIndex) = 0
                            x = 0
                            ' Each hole in the perimeter adds one to Holes. The second pass uses
                            ' that count to reserve fenestration indexes on the surface.
                            While Not Rsrfptr.GetPerimeter.GetHole(x) Is Nothing
                                x += 1
                                RoomSurfTrack.Holes(RsrfIndex) = RoomSurfTrack.Holes(RsrfIndex) + 1
                            End While

                            If Not Rsrfptr.parentSurface Is Nothing Then
                                RoomSurfTrack.HasParent(RsrfIndex) = True
                                ' The child stores its parent's room-surface index, and the
                                ' parent's AssocFen counts how many children point to it.
                                RoomSurfTrack.Parent(RsrfIndex) = RoomSurfTrack.SurfToIndex(PM, Rsrfptr.parentSurface)
                                RoomSurfTrack.AssocFen(RoomSurfTrack.Parent(RsrfIndex)) = RoomSurfTrack.AssocFen(RoomSurfTrack.Parent(RsrfIndex)) + 1
                            Else
                                RoomSurfTrack.HasParent(RsrfIndex) = False
                                'Zone surfaces are -2
                                RoomSurfTrack.Parent(RsrfIndex) = -2
                                RoomSurfTrack.Code(RsrfIndex) = "S"c
                            End If

                            RsrfIndex += 1
                        End If
                    End While
                    ' CompleteGuide runs only after every entry in the room is filled, because
                    ' child entries refer to their parents by index.
                    RoomSurfTrack.CompleteGuide(PM) 'This sub separates windows from their parent and glass doors

                    RsrfIndex = 0
                    'Now, it is important to know the Room Surface...
                    While Not RmPtr.GetSurface(RsrfIndex) Is Nothing

                        'TBD information comes from rmsurface
                        Rsrfptr = RmPtr.GetSurface(RsrfIndex)
                        If RoomSurfTrack.Code(RsrfIndex) = "S" Then
                            IDFSurf = New clsIDFSurface
                            'This naming convention is measure to ensure singleness
                            IDFSurf.Name = Rsrfptr.zoneSurface.GUID & "_1_" & RmIndex & "_" & RsrfIndex
                            Try
                                ' If reading the construction throws, the surface falls back to
                                ' the building element's own name.
                                If Rsrfptr.zoneSurface.buildingElement.ghost <> 0 Then
                                    'Ghost surfaces get the generic IRT construction
                                    IDFSurf.ConstructionName = "IRTConstruction"

                                Else
                                    IDFSurf.ConstructionName = HandlePunc(Rsrfptr.zoneSurface.buildingElement.GetConstruction.name)
                                End If
                            Catch ex As Exception
                                IDFSurf.ConstructionName = HandlePunc(Rsrfptr.zoneSurface.buildingElement.name)
                            End Try
                            IDFSurf.ParentZoneName = IDFZone.Name
                            IDFSurf.SurfaceArea = Rsrfptr.area
                            IDFSurf.Inclination = Rsrfptr.zoneSurface.inclination
                            IDFSurf.Orientation = Rsrfptr.zoneSurface.orientation
                            SurfName = IDFSurf.Name

                            IDFSurf.OBoundCondObjName = ""
                            ' Surface types not listed here leave OBoundaryCondition unset at this
                            ' point.
                            Select Case Rsrfptr.zoneSurface.type
                                Case TBD.SurfaceType.ltEXTERIOR_WALL
                                    IDFSurf.OBoundaryCondition = 3
                                Case TBD.SurfaceType.ltUNDERGROUND_WALL
                                    IDFSurf.OBoundaryCondition = 2
                                Case TBD.SurfaceType.ltINTERIOR_WALL
                                    ' Interior walls never become surfaces. Every path through
                                    ' this case jumps to NextSurface, and the internal-mass option
                                    ' decides only whether a mass is added.
                                    If Not PM.Options.InternalMass Then
                                        RsrfIndex += 1
                                        GoTo NextSurface
                                    Else
                                        ' Only surfaces with reversed equal to 0 produce an
                                        ' internal mass.
                                        If Rsrfptr.zoneSurface.reversed = 0 Then
                                            Dim IDFMass As New clsIDFInternalMass
                                            ' The suffix is the current count of internal masses,
                                            ' so the masses get distinct names, for example
                                            ' Zone_I_0, then Zone_I_1.
                                            IDFMass.Name = IDFZone.Name & "_I_" & PM.IDF.InternalMasses.Count
                                            IDFMass.ConstructionName = IDFSurf.ConstructionName
                                            IDFMass.ZoneName = IDFZone.Name

                                            ' The area is computed from the copied polygon only
                                            ' when GreaterArea is 0. A polygon with fewer than 3
                                            ' vertices gives area 0.
                                            If RoomSurfTrack.GreaterArea(RsrfIndex) = 0 Then
                                                If RoomSurfTrack.VH(RsrfIndex).NumVerts < 3 Then
                                                    IDFMass.SurfaceArea = 0
                                                Else
                                                    IDFMass.SurfaceArea = modPlane.AnglesAndArea(PM, RoomSurfTrack.VH(RsrfIndex), False)(2)
                                                End If
                                            End If

                                            ' Masses with zero area are dropped rather than added.
                                            If IDFMass.SurfaceArea = 0 Then
                                                RsrfIndex += 1
                                                GoTo NextSurface
                                            Else
                                                PM.IDF.InternalMasses.Add(IDFMass)
                                            End If


                                        End If
                                    End If
                                    RsrfIndex += 1
                                    GoTo NextSurface

                                Case TBD.SurfaceType.ltROOF_CEILING
                                    'in tbd terms, idf pos(+) is reversed
                                    If Rsrfptr.zoneSurface.reversed <> 0 AndAlso Rsrfptr.zoneSurface.inclination = 0 Then IDFSurf.ConstructionName = FmtStr("FMT_ReverseOrder", IDFSurf.ConstructionName)
                                    If Not Rsrfptr.zoneSurface.reversed AndAlso Rsrfptr.zoneSurface.inclination = 180 Then IDFSurf.ConstructionName = FmtStr("FMT_ReverseOrder", IDFSurf.ConstructionName)

                                    If Not Rsrfptr.zoneSurface.linkSurface Is Nothing Then
                                        'find name of linkSurface Zone, if possible
                                        If Rsrfptr.zoneSurface.linkSurface.zone.fixedConvectionCoefficient = -1 Then
                                            IDFSurf.OBoundaryCondition = 3
                                        Else
                                            IDFSurf.OBoundaryCondition = 4
                                            IDFSurf.OBoundCondObjName = Rsrfptr.zoneSurface.linkSurface.zone.GUID
                                        End If
                                    Else
                                        ' When there is no link, the surface is logged and its
                                        ' boundary object is set to its own zone.
                                        AddCommentToLogFile(PM, FmtStr("FMT_SurfaceLinkError", OtherZone.name))
                                        IDFSurf.OBoundaryCondition = 1
                                        IDFSurf.OBoundCondObjName = IDFZone.Name
                                    End If

                                Case TBD.SurfaceType.ltEXTERIOR_FLOOR
                                    IDFSurf.OBoundaryCondition = 1
                                    IDFSurf.OBoundCondObjName = IDFZone.Name

                            End Select


                            IDFSurf.VH.ReportedName = IDFZone.Name

                            ' The vertex data is copied from the guide entry, so later changes to
                            ' the guide entry do not reach this surface through this call.
                            IDFSurf.VH.CopyVH(RoomSurfTrack.VH(RsrfIndex))
                            'Sets up an array of fenestration surface names ahead of time
                            For SurfIndex = 0 To RoomSurfTrack.Holes(RsrfIndex) - 1
                                IDFSurf.FenSurfIndex.Add(PM.IDF.FenestrationSurfaces.Count + SurfIndex)
                            Next SurfIndex
                            '"Safety Prep"
                            RoomSurfTrack.IDFSurface(RsrfIndex) = IDFSurf
                            x = PM.IDF.Surfaces.Count
                            PM.IDF.Surfaces.Add(IDFSurf)
                        Else
                            If RoomSurfTrack.Code(RsrfIndex) = "F" Then
                                'Holes (zone and parent) are discarded
                                RsrfIndex += 1
                                GoTo NextSurface
                            ElseIf RoomSurfTrack.Code(RsrfIndex) = "D" Then
                                RsrfIndex += 1
                                GoTo NextSurface
                            ElseIf RoomSurfTrack.Code(RsrfIndex) = "P" OrElse RoomSurfTrack.Code(RsrfIndex) = "W" Then
                                ' Windows are emitted only on exterior walls, or on ceilings
                                ' linked to an omitted zone. Windows in every other surface are
                                ' skipped.
                                If Not Rsrfptr.zoneSurface.type = TBD.SurfaceType.ltEXTERIOR_WALL Then
                                    If Not (Rsrfptr.zoneSurface.type = TBD.SurfaceType.ltROOF_CEILING AndAlso Not Rsrfptr.zoneSurface.linkSurface Is Nothing AndAlso Rsrfptr.zoneSurface.linkSurface.zone.fixedConvectionCoefficient = -1) Then
                                        RsrfIndex += 1
                                        GoTo NextSurface
                                    End If

                                End If
                                IDFGlass = New clsIDFFenestrationSurface
                                ' Window names use the zone name plus the room and surface
                                ' indexes, so they are distinct within a zone.
                                IDFGlass.Name = IDFZone.Name & "_2_" & RmIndex & "_" & RsrfIndex

                                Try
                                    'Once again, a convention is made to assure singleness
                                    IDFGlass.ConstructionName = HandlePunc(Rsrfptr.zoneSurface.buildingElement.GetConstruction.name)

                                Catch ex As Exception
                                    IDFGlass.ConstructionName = HandlePunc(Rsrfptr.zoneSurface.buildingElement.name)
                                End Try

                                'Doors and Windows
                                IDFGlass.FrVH.ReportedName = IDFZone.Name
                                IDFGlass.PaVH.ReportedName = IDFZone.Name

                                IDFGlass.PaVH.CopyVH(RoomSurfTrack.VH(RsrfIndex))
                                IDFGlass.FrVH.CopyVH(RoomSurfTrack.VH(RsrfIndex))

                                If RoomSurfTrack.Code(RsrfIndex) = "P" Then 'Holes
                                    ' A "P" entry's parent is itself a hole entry. The building
                                    ' surface is therefore the parent's parent, while a "W" entry
                                    ' uses its direct parent.
                                    IDFGlass.BuildingSurfaceName = RoomSurfTrack.IDFSurface(RoomSurfTrack.Parent(RoomSurfTrack.Parent(RsrfIndex))).Name
                                Else 'Parent is surface
                                    IDFGlass.BuildingSurfaceName = RoomSurfTrack.IDFSurface(RoomSurfTrack.Parent(RsrfIndex)).Name
                                End If
                                ' The stored index is looked up from the name just set, so it only
                                ' resolves if the parent surface was added to PM.IDF.Surfaces
                                ' earlier in this pass.
                                IDFGlass.BuildingSurfaceIndex = SurfaceNameToIndex(PM, IDFGlass.BuildingSurfaceName, True)
                                IDFGlass.PaneArea = Rsrfptr.area
                                If RoomSurfTrack.Code(RsrfIndex) = "P" Then 'Holes

                                    Dim ParentSurf As TBD.RoomSurface = RmPtr.GetSurface(RoomSurfTrack.Parent(RsrfIndex))
                                    Dim strTemp As String = ""
                                    Try
                                        ' The frame and divider name is taken from the parent
                                        ' hole's construction, falling back to the parent's
                                        ' building-element name.
                                        strTemp = HandlePunc(ParentSurf.zoneSurface.buildingElement.GetConstruction.name)
                                    Catch ex As Exception
                                        strTemp = HandlePunc(ParentSurf.zoneSurface.buildingElement.name)
                                    End Try

                                    IDFGlass.FrameAndDividerName = strTemp
                                    ' The frame area is the parent's GreaterArea minus the pane
                                    ' area. For example, 2.0 minus 1.6 leaves a frame of 0.4. A
                                    ' negative result raises error 5003.
                                    IDFGlass.FrameArea = RoomSurfTrack.GreaterArea(RoomSurfTrack.Parent(RsrfIndex)) - IDFGlass.PaneArea
                                    If IDFGlass.FrameArea < 0 Then
                                        ErrorOhHeckExport(PM, "5003")
                                    End If
                                    IDFGlass.FrVH = RoomSurfTrack.VH(RoomSurfTrack.Parent(RsrfIndex))
                                Else
                                    IDFGlass.FrameAndDividerName = ""
                                    IDFGlass.FrameArea = 0
                                End If
                                PM.IDF.FenestrationSurfaces.Add(IDFGlass)
                                FenIndex -= 1
                            End If

                        End If
                        RsrfIndex += 1
NextSurface:
                    End While


                    RoomSurfTrack = Nothing
                    RmIndex += 1
                End While
                RsrfIndex = 0
                ' This pass covers zone surfaces rather than room surfaces. An interior wall with
                ' no room surface and a false reversed flag becomes an internal mass whatever the
                ' internal-mass option is set to.
                While Not OtherZone.GetSurface(RsrfIndex) Is Nothing
                    ZSurf = OtherZone.GetSurface(RsrfIndex)
                    'In a strange case, we'll add an Internal Mass element for an unused
                    'interior surface
                    If ZSurf.type = TBD.SurfaceType.ltINTERIOR_WALL Then
                        If (ZSurf.GetRoomSurface(0) Is Nothing) Then
                            If Not ZSurf.reversed Then
                                Dim IDFMass As New clsIDFInternalMass
                                'Store the zone name
                                IDFMass.ZoneName = IDFZone.Name

                                Try
                                    If ZSurf.buildingElement.ghost <> 0 Then
                                        IDFMass.ConstructionName = "IRTConstruction"
                                    Else
                                        IDFMass.ConstructionName = HandlePunc(ZSurf.buildingElement.GetConstruction.name)
                                    End If
                                Catch ex As Exception
                                    IDFMass.ConstructionName = HandlePunc(ZSurf.buildingElement.name)
                                End Try

                                IDFMass.SurfaceArea = ZSurf.area
                                'This name guarantees if the event is unique
                                IDFMass.Name = IDFZone.Name & "_I_" & PM.IDF.InternalMasses.Count
                                PM.IDF.InternalMasses.Add(IDFMass)

                            End If
                        End If
                    End If
                    RsrfIndex += 1
                End While

                ZOneIndex += 1

                ' Two progress bars are fed: the stage bar runs from 0 to 40 and the step bar from
                ' 0 to 100. For example, with 4 zones, the first exported zone gives 10 and 25.
                ' Omitted zones do not update either bar.
                NewPerc0 = 40 * (ZOneIndex / ZoneCount)
                If NewPerc0 <> PercComp0 Then
                    modMisc.ProgStageValue(PM, NewPerc0)
                    PercComp0 = NewPerc0
                End If
                NewPerc1 = 100 * (ZOneIndex / ZoneCount)
                ' Refreshing and calling DoEvents only when the step value changes keeps UI
                ' updates to at most one per percentage point.
                If +NewPerc1 <> PercComp1 Then
                    modMisc.ProgStepValue(PM, NewPerc1)
                    modMisc.ProgRefresh(PM)
                    Application.DoEvents()
                    PercComp1 = NewPerc1
                End If

            End If
        End While
        Finally
        ' Cleanup runs only for a separately opened file. doc is Nothing if creating it failed, in
        ' which case nothing is closed or deleted.
        If Not zeroBEpath = "NO" AndAlso Not doc Is Nothing Then
            doc.close()
            If Marshal.IsComObject(doc) Then Marshal.ReleaseComObject(doc)
            File.Delete(zeroBEpath)
        End If
        End Try

    End Sub



    ''' <summary>
    ''' Commas become periods, exclamation marks are removed and the result is trimmed. For example,
    ''' "Wall, ext!" becomes "Wall. ext". Every name lookup in this module relies on the same
    ''' cleaning being applied on both sides.
    ''' </summary>
    Public Function HandlePunc(ByVal mystring As String) As String
        'Commas in names are not good for IDF
        'Also, exclamations in names are handled by the reader as comments!

        HandlePunc = mystring.Replace(",", ".").Replace("!", "").Trim
    End Function
End Module
