' Reads a source TBD model into the NPO object model, then writes four rotated baseline TBD files
' whose envelope uses shared baseline building elements and library constructions. LoadTBDData
' brings Building's elements, zones and zone groups in line with the source file. CreateBPRM calls
' CreateBaseline for 0, 90, 180 and 270 degrees; each call copies the source, rotates the copy
' (through the linked 3D model or RotateBaselineGeometry) and passes it to CreateBaselineGeometry.
' That method rebuilds the NPO surfaces, lets SetBuildingElements move surfaces onto baseline
' elements held in the per-slot baseline arrays, caps glazing with ReduceSurfArea, then runs
' SetConstructions and DeleteUnused. The baseline arrays, bTwoPercent and bCalcUValues are class
' state carried from one of these calls to the next, so the calls must run in this order, and on
' the 0° pass the proposed and baseline area-weighted U-values are gathered into proposedUValCol
' and baselineUValCol.
Imports System.Collections.ObjectModel
Imports TBD, TCD, TAS3D
Imports NPOData.Functions

''' <summary>
''' Project and SourceTBD must be set before LoadTBDData or CreateBPRM is called, because both read
''' them directly. Building is the NPO model that LoadTBDData fills and that every later step looks
''' objects up in by GUID.
''' </summary>
Public Class WzdGeometry
    Public Property Project As Project
    ''' <summary>
    ''' Starts as an empty Building, so a first LoadTBDData creates every element, zone and group.
    ''' Later loads reconcile against what is already here rather than starting over, which keeps
    ''' user settings on existing objects.
    ''' </summary>
    Public Property Building As Building = New Building
    Public Property SourceTBD As FileDetails
    ''' <summary>
    ''' Baseline building elements added to the open TBD document, one array per baseline element
    ''' kind, each with slots 0 to 2 indexed by the surface's SurfaceType value. SetConstructions
    ''' pairs slots 0, 1 and 2 with the NR., R. and SH. construction name prefixes, and
    ''' CalcBaselineUValue treats slot 2 as semiheated. A slot stays Nothing until the first surface
    ''' needs it, and every creation is guarded by an Is Nothing test, so each kind is created at
    ''' most once per slot per baseline file. SetBuildingElements clears all slots at the start of
    ''' each pass.
    ''' </summary>
    Dim baselineRoof(2), baselineWall(2), baselineFloor(2), baselineGroundFloor(2), baselineSwingDoor(2), baselineNonswingDoor(2), baselineBelowGradeWall(2), baselineWinNonMetal(2), baselineWinMetalCurtainWallStoreFront(2), baselineWinMetalEntrance(2), baselineWinMetalOther(2),
        baselineWin0to10(2), baselineWin10to20(2), baselineWin20to30(2), baselineWin30to40(2), baselineSkyCurbGlass(2), baselineSkyCurbPlastic(2), baselineSkyNoCurbAll(2), baselineSkyAllTypes(2), baselineSkyAllTypes0to2(2), baselineSkyAllTypes2Plus(2) As Tbd.buildingElement
    ''' <summary>
    ''' CreateBPRM sets this True for the 0° pass and False before the rotated passes, so
    ''' CreateBaselineGeometry builds the proposed and baseline U-value tables only once, from the
    ''' unrotated copy; the rotated passes leave those tables as the 0° pass filled them.
    ''' </summary>
    Dim bCalcUValues As Boolean
    ''' <summary>
    ''' Filled by CalcWeightedUValue with nine accumulators in a fixed order: roof, walls above
    ''' grade, walls below grade, semiheated envelope, floors, slab-on-grade, doors, vertical
    ''' glazing, skylight. CalcProposedUValue clears it first.
    ''' </summary>
    ReadOnly Property proposedUValCol As System.Collections.ObjectModel.Collection(Of WeightedUValueObj) = New System.Collections.ObjectModel.Collection(Of WeightedUValueObj)
    ''' <summary>
    ''' Filled by CalcBaselineUValue with the same nine accumulator kinds in the same order as
    ''' proposedUValCol, so index n of the two collections refers to the same category.
    ''' </summary>
    ReadOnly Property baselineUValCol As System.Collections.ObjectModel.Collection(Of WeightedUValueObj) = New System.Collections.ObjectModel.Collection(Of WeightedUValueObj)
    ''' <summary>
    ''' Written by CreateBaselineGeometry for each building area type in turn, so after that loop it
    ''' holds the figures of the last area type processed. The proposed value is the measured
    ''' glazing percentage.
    ''' </summary>
    Property proposedWindowArea As Single
    ''' <summary>
    ''' Starts as the measured percentage and is lowered to the cap when the cap is exceeded. For
    ''' example, 50% measured with a 0.4 cap gives proposed 50 and baseline 40.
    ''' </summary>
    Property baselineWindowArea As Single
    ''' <summary>
    ''' Measured skylight share of roof area, as a percentage; like the window figures, it is
    ''' overwritten for each building area type.
    ''' </summary>
    Property proposedRooflightArea As Single
    ''' <summary>
    ''' Measured skylight percentage, lowered to SkyRAdv × 100 when the measured share is above
    ''' SkyRAdv.
    ''' </summary>
    Property baselineRooflightArea As Single
    ''' <summary>
    ''' True when the skylight share of roof area is 2% or less. It is reset to False at the start
    ''' of each building area type. The reg2016 skylight assignment reads it within that same area
    ''' type, while SetConstructions later reads whatever value the last area type left.
    ''' </summary>
    Dim bTwoPercent As Boolean
    ''' <summary>
    ''' Rule year that drives the choice of caps, skylight elements and construction tables. reg2013
    ''' and reg2010 use fixed caps of 40% glazing and 5% skylight and keep separate skylight
    ''' elements per kind. reg2016 alone triggers the window-percentage bands and the G3.4 table
    ''' folders.
    ''' </summary>
    Property WzdGeometryRegYear As regYear

    ''' <summary>
    ''' All user-visible text in this class is looked up here by key, including the label that
    ''' CreateBPRM puts in baseline file names and the pane, frame and null labels used to match
    ''' element names.
    ''' </summary>
    Dim rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager




    ''' <summary>
    ''' Reconciles the NPO Building with the source TBD in three mark-and-sweep passes, for building
    ''' elements, zones and zone groups. Every existing NPO object is first marked bRemove and its
    ''' membership list cleared; objects found in the TBD are then updated or created and unmarked,
    ''' and any object still marked is removed. Returns False only when the source cannot be opened
    ''' read-only. Progress goes through bgw.ReportProgress, which needs WorkerReportsProgress set
    ''' on the worker.
    ''' </summary>
    Public Function LoadTBDData(ByVal bgw As System.ComponentModel.BackgroundWorker) As Boolean

        bgw.ReportProgress(0, rm.GetString("LBL_OpeningSourceTBD"))

        ' Probing the file before the TBD document is created means an inaccessible source ends
        ' with a message and False before any COM document is opened.
        If Not EDSL.Controls.FileAccess.TryOpenFileReadOnly(SourceTBD.FilePath, False) Then
            MsgBox(rm.GetString("LBL_CouldNotAccessSourceTBDFile"))
            Return False
        End If

        Dim tbdDoc As New Tbd.TBDDocumentClass
        tbdDoc.openReadOnly(SourceTBD.FilePath)

        Dim tbdBuilding As Tbd.Building = tbdDoc.Building
        ' Copies the building GUID so the NPO Building is tied to the TBD building it was loaded
        ' from.
        Building.GUID = tbdBuilding.GUID ' set building GUID

        Dim tbdBuildingElement As Tbd.buildingElement
        Dim tbdZoneGroup As Tbd.ZoneGroup
        Dim tbdZone As Tbd.zone
        Dim tbdZoneSurface As Tbd.zoneSurface

        Dim npoBuildingElement As npoData.BuildingElement
        Dim npoZoneGroup As npoData.ZoneGroup
        Dim npoZone As npoData.Zone
        Dim npoSurface As npoData.Surface

        Dim i, z As Integer
        bgw.ReportProgress(0, rm.GetString("LBL_ImportingBuildingElements"))

        ' begin by preparing lists of items to be deleted
        For Each npoBuildingElement In Building.BuildingElements
            ' Every element is marked for removal and stripped of its surfaces. The element loop
            ' below unmarks those still in the TBD, and the zone loop adds their surfaces back, so
            ' no surface from an earlier load stays attached.
            npoBuildingElement.bRemove = True
            npoBuildingElement.Surfaces.Clear()
        Next

        i = 0
        ' TBD collections in this class are walked by index from 0 until the getter returns
        ' Nothing. Matching is by GUID, so NPO settings not assigned in the update branch, such as
        ' BEType, survive a reload; only name, description, area and TAS type are refreshed there.
        Do While Not tbdBuilding.GetBuildingElement(i) Is Nothing

            tbdBuildingElement = tbdBuilding.GetBuildingElement(i)

            ' try to find npo Building Element that corresponds to tbd building element
            npoBuildingElement =
                    Building.BEByGUID(tbdBuildingElement.GUID)

            ' An existing element keeps its BEType. Its area is recomputed through
            ' CalcBESurfaceArea because the geometry in the TBD may have changed since the last
            ' load.
            If npoBuildingElement IsNot Nothing Then ' there is a corresponding npo object
                npoBuildingElement.Name = tbdBuildingElement.name
                npoBuildingElement.Description = tbdBuildingElement.description

                ' areas may have changed
                npoBuildingElement.Area = CalcBESurfaceArea(tbdBuildingElement)
                npoBuildingElement.bRemove = False
                npoBuildingElement.TasBEType = tbdBuildingElement.BEType

            Else ' there is no corresponding npo object, so we create it.
                npoBuildingElement = New npoData.BuildingElement
                npoBuildingElement.GUID = tbdBuildingElement.GUID
                npoBuildingElement.Name = tbdBuildingElement.name
                npoBuildingElement.Description = tbdBuildingElement.description
                ' New elements start with BEType Unassigned and an area summed from their zone
                ' surfaces, the same as a refreshed element.
                npoBuildingElement.BEType = Type.Unassigned
                npoBuildingElement.bRemove = False
                npoBuildingElement.Area = CalcBESurfaceArea(tbdBuildingElement)
                npoBuildingElement.TasBEType = tbdBuildingElement.BEType
                Building.BuildingElements.Add(npoBuildingElement)
            End If

            i += 1 ' loop to the next tbd object
        Loop

        ' now delete npo objects that do not correspond to tbd objects
        z = Building.BuildingElements.Count - 1
        ' The loop walks backwards so removing item z does not shift items still to be visited; a
        ' forward For Each over the collection would fail once it is modified.
        Do While z >= 0
            npoBuildingElement = Building.BuildingElements.Item(z)
            If npoBuildingElement.bRemove = True Then
                Building.BuildingElements.Remove(npoBuildingElement)
                npoBuildingElement = Nothing
            End If
            z -= 1
        Loop

        ' now move on to zones
        bgw.ReportProgress(0, rm.GetString("LBL_ImportingZones"))

        ' Same marking as for elements: each zone is flagged for removal and its surface list
        ' emptied, to be rebuilt by the zone loop below.
        For Each npoZone In Building.Zones
            npoZone.bRemove = True
            npoZone.Surfaces.Clear()
        Next

        i = 0
        ' Zones are matched by GUID. Number, name and description are refreshed, while SpaceType
        ' and ZoneCategory are kept for existing zones; new zones default to Conditioned and
        ' NonResidential.
        Do While Not tbdBuilding.GetZone(i) Is Nothing

            tbdZone = tbdBuilding.GetZone(i)

            ' try to find npo Zone that corresponds to tbd Zone
            npoZone =
                Building.ZoneByGUID(tbdZone.GUID)

            If npoZone IsNot Nothing Then ' there is a corresponding npo object
                npoZone.Number = tbdZone.number
                npoZone.Name = tbdZone.name
                npoZone.Description = tbdZone.description
                npoZone.bRemove = False
            Else ' there is no corresponding npo object, so we create it.
                npoZone = New npoData.Zone
                npoZone.Number = tbdZone.number
                npoZone.Name = tbdZone.name
                npoZone.Description = tbdZone.description
                npoZone.GUID = tbdZone.GUID
                npoZone.SpaceType = npoData.SpaceType.Conditioned
                npoZone.ZoneCategory = npoData.ZoneCategory.NonResidential
                npoZone.bRemove = False
                Building.Zones.Add(npoZone)
            End If

            ' The zone is flagged external only when the TBD facade length is negative. For
            ' example, -1 gives True, while 0 or any positive length gives False.
            If tbdZone.facadeLength < 0 Then
                npoZone.bExternal = True
            Else
                npoZone.bExternal = False
            End If

            ' Keeps the TBD zone object on the NPO zone; CreateBaselineGeometry later reads it
            ' back through npoSurface.Zone.tbdZone.
            npoZone.tbdZone = tbdZone

            ' now loop through zone surfaces and set building elements and relationships
            Dim q As Integer = 0
            ' Rebuilds the zone's surfaces from the TBD zone. Each new NPO surface takes the TBD
            ' number and GUID and starts Unassigned; CreateBaselineGeometry sets the real surface
            ' type later. Each surface is added both to the zone and to the NPO element used by
            ' its TBD surface.
            Do While Not tbdZone.GetSurface(q) Is Nothing
                tbdZoneSurface = tbdZone.GetSurface(q)
                npoSurface = New npoData.Surface
                npoSurface.Number = tbdZoneSurface.number
                npoSurface.GUID = tbdZoneSurface.GUID

                npoSurface.SurfaceType = SurfaceType.Unassigned
                npoSurface.Zone = npoZone
                npoZone.Surfaces.Add(npoSurface)

                ' now set building element that tbd references
                tbdBuildingElement = tbdZoneSurface.buildingElement

                ' find corresponding npo object
                npoBuildingElement = Building.BEByGUID(tbdBuildingElement.GUID)
                ' The element pass above created an NPO element for every TBD element, so BEByGUID
                ' is expected to find one here, and the surface joins that element's Surfaces
                ' list.
                npoBuildingElement.Surfaces.Add(npoSurface)

                q += 1
            Loop

            i += 1
        Loop

        ' now delete npo objects that do not correspond to tbd objects
        z = Building.Zones.Count - 1
        ' Same backward sweep as for elements, dropping zones no longer present in the TBD.
        Do While z >= 0
            npoZone = Building.Zones.Item(z)
            If npoZone.bRemove = True Then
                Building.Zones.Remove(npoZone)
                npoZone = Nothing
            End If
            z -= 1
        Loop

        bgw.ReportProgress(0, rm.GetString("LBL_ImportingZonegroups"))

        ' move onto zone groups
        For Each npoZoneGroup In Building.ZoneGroups
            ' Zone groups are matched by name, not GUID. A group renamed in the TBD therefore
            ' drops the old NPO group and creates a new one with the default SpaceType
            ' Conditioned.
            npoZoneGroup.bRemove = True
            npoZoneGroup.Zones.Clear()
        Next

        i = 0
        Do While Not tbdBuilding.GetZoneGroup(i) Is Nothing

            tbdZoneGroup = tbdBuilding.GetZoneGroup(i)

            ' try to find npo ZoneGroup that corresponds to tbd ZoneGroup
            npoZoneGroup =
                Building.ZoneGroupByName(tbdZoneGroup.name)

            If npoZoneGroup IsNot Nothing Then ' there is a corresponding npo object
                npoZoneGroup.Name = tbdZoneGroup.name
                npoZoneGroup.Description = tbdZoneGroup.description
                npoZoneGroup.ZoneGroupType = tbdZoneGroup.type
                npoZoneGroup.bRemove = False
            Else ' there is no corresponding npo object, so we create it.
                npoZoneGroup = New npoData.ZoneGroup
                npoZoneGroup.Name = tbdZoneGroup.name
                npoZoneGroup.Description = tbdZoneGroup.description
                npoZoneGroup.ZoneGroupType = tbdZoneGroup.type
                npoZoneGroup.SpaceType = npoData.SpaceType.Conditioned
                npoZoneGroup.bRemove = False
                Building.ZoneGroups.Add(npoZoneGroup)
            End If

            ' now update zone memberships
            Dim q As Integer = 0
            ' Group membership is rebuilt from the TBD, whose group zone list is also indexed from
            ' 0. Zones were reconciled above, so a miss here means ZoneByGUID cannot find a zone
            ' that the group references.
            Do While Not tbdZoneGroup.GetZone(q) Is Nothing
                tbdZone = tbdZoneGroup.GetZone(q)

                ' try to find corresponding npo zone.
                npoZone = Building.ZoneByGUID(tbdZone.GUID)
                If npoZone IsNot Nothing Then
                    ' add zone to ZoneGroup
                    npoZoneGroup.Zones.Add(npoZone)
                Else

                    ' The message is informational only: the group is kept without that zone and
                    ' the load carries on.
                    MsgBox(String.Format(
                           rm.GetString(
                               "FMT_ZoneNumberZoneNameInZoneGroupNotFound"),
                           tbdZone.number, tbdZone.name, tbdZoneGroup.name),
                           MsgBoxStyle.Information,
                           rm.GetString("LBL_ZoneInGroupNotFoundInBuilding"))
                End If

                q += 1
            Loop

            i += 1
        Loop


        ' now delete npo objects that do not correspond to TBD objects
        z = Building.ZoneGroups.Count - 1
        ' Groups still marked after the TBD pass are removed, walking backwards as before.
        Do While z >= 0
            npoZoneGroup = Building.ZoneGroups.Item(z)
            If npoZoneGroup.bRemove = True Then
                Building.ZoneGroups.Remove(npoZoneGroup)
                npoZoneGroup = Nothing
            End If
            z -= 1
        Loop

        ' The read-only document is closed before returning; the zones keep the TBD zone objects
        ' stored on them.
        tbdDoc.close()
        tbdDoc = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Sums the areas of the element's zone surfaces. zoneSurfaces is read from index 1 until it
    ''' returns Nothing, so an element with no surfaces gives 0. For example, surfaces of 12.5 and
    ''' 7.5 give 20.
    ''' </summary>
    Private Function CalcBESurfaceArea(BE As Tbd.buildingElement) As Single

        Dim i As Integer = 1
        Dim TotalArea As Single = 0
        Do While Not BE.zoneSurfaces(i) Is Nothing
            Dim SurfArea As Single = BE.zoneSurfaces(i).area
            TotalArea = TotalArea + SurfArea
            i += 1
        Loop

        Return TotalArea

    End Function

    ''' <summary>
    ''' Creates the four baseline files in the order 0°, 90°, 180°, 270° and returns False at the
    ''' first one that fails. Files written by earlier passes stay on disk and registered in the
    ''' project.
    ''' </summary>
    Public Function CreateBPRM(ByVal bgw As System.ComponentModel.BackgroundWorker, ByVal useT3D As Boolean) As Boolean

        ' Only this first pass gathers U-values. The rotated passes then leave proposedUValCol and
        ' baselineUValCol as the 0° pass filled them.
        bCalcUValues = True ' find u-values of proposed model surfaces

        If Not CreateBaseline(rm.GetString("LBL_Baseline") & "_000.tbd", 0, bgw, useT3D) _
            Then Return False
        bCalcUValues = False

        If Not CreateBaseline(rm.GetString("LBL_Baseline") & "_090.tbd", 90, bgw, useT3D) _
            Then Return False
        If Not CreateBaseline(rm.GetString("LBL_Baseline") & "_180.tbd", 180, bgw, useT3D) _
            Then Return False
        If Not CreateBaseline(rm.GetString("LBL_Baseline") & "_270.tbd", 270, bgw, useT3D) _
            Then Return False

        bgw.ReportProgress(0, rm.GetString("LBL_Complete"))

        Return True

    End Function

    ''' <summary>
    ''' Copies the source TBD to a file whose name comes from strReplace, records it in the project
    ''' list for this angle, rotates it, and builds baseline geometry and constructions in it.
    ''' Returns False if the copy fails, if the 3D export reports failure, or if
    ''' CreateBaselineGeometry fails.
    ''' </summary>
    Public Function CreateBaseline(ByVal strReplace As String, ByVal rotationAngle As Integer, ByVal bgw As System.ComponentModel.BackgroundWorker, ByVal uset3d As Boolean) As Boolean

        ' Replace with start 1, count -1 and CompareMethod.Text swaps every '.tbd', ignoring case,
        ' including one inside a folder name. For example, 'Office.TBD' with the 90° argument
        ' becomes 'Office' followed by the baseline label and '_090.tbd'.
        Dim BaselineFilePath As String = Replace(SourceTBD.FilePath, ".tbd", strReplace, 1, -1, CompareMethod.Text)
        Try
            ' Overwriting lets a rerun replace the baseline files from an earlier run; any failure
            ' to copy is reported as the source being inaccessible.
            System.IO.File.Copy(SourceTBD.FilePath, BaselineFilePath, overwrite:=True)
        Catch
            MsgBox(FmtStr("STR_CouldNotAccessSourceTBDFile"),
                   MsgBoxStyle.Exclamation,
                   FmtStr("LBL_AshraeNPOStudio"))
            Return False
        End Try

        ' log file in project manager object
        Dim bf As NPOData.FileDetails = New NPOData.FileDetails(BaselineFilePath)
        ' Each project list is cleared before adding, so it holds only the newest file for that
        ' angle. An angle other than 0, 90, 180 or 270 is not recorded and has no progress
        ' message, but the copy is still processed.
        Select Case rotationAngle
            Case 0
                bgw.ReportProgress(0, rm.GetString("LBL_Creating0degBuildingFile"))
                bf.NPOType = NPOType.Baseline0
                Project.Baseline0Files.Clear()
                Project.Baseline0Files.Add(bf)
            Case 90
                bgw.ReportProgress(0, rm.GetString("LBL_Creating90degBuildingFile"))
                bf.NPOType = NPOType.Baseline90
                Project.Baseline90Files.Clear()
                Project.Baseline90Files.Add(bf)
            Case 180
                bgw.ReportProgress(0, rm.GetString("LBL_Creating180degBuildingFile"))
                bf.NPOType = NPOType.Baseline180
                Project.Baseline180Files.Clear()
                Project.Baseline180Files.Add(bf)
            Case 270
                bgw.ReportProgress(0, rm.GetString("LBL_Creating270degBuildingFile"))
                bf.NPOType = NPOType.Baseline270
                Project.Baseline270Files.Clear()
                Project.Baseline270Files.Add(bf)
        End Select

        Dim tbdDoc As Tbd.TBDDocument
        tbdDoc = New Tbd.TBDDocumentClass
        ' The copy is opened read-only only to read the path of its linked 3D file, then released
        ' before the same file is opened for writing below.
        tbdDoc.openReadOnly(bf.FilePath)
        Dim t3dFile As String = tbdDoc.Building.path3DFile
        EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc)
        tbdDoc = Nothing

        ' try to export 3D file, rotate the building in the process and save as new .tbd file
        Dim t3DSuccess As Boolean
        ' The 3D route is taken only when the linked 3D file exists and uset3d is True. Otherwise
        ' the geometry already in the TBD copy is rotated in place.
        If IO.File.Exists(t3dFile) AndAlso uset3d = True Then
            Dim t3D As TAS3D.T3DDocumentClass = New TAS3D.T3DDocumentClass
            t3DSuccess = t3D.Open(t3dFile)

            bgw.ReportProgress(0, rm.GetString("LBL_ReexportingGeometryFrom3DFile"))

            ' The new north angle is the old one plus the rotation, wrapped once. For example, 300
            ' + 90 = 390 becomes 30. CInt rounds the sum first, so 12.6 + 90 becomes 103.
            Dim tmp As Integer = CInt(t3D.Building.northAngle + rotationAngle)
            If tmp >= 360 Then
                tmp -= 360
            End If
            t3D.Building.northAngle = tmp

            ' The rotated 3D model is exported with bf.FilePath as the target, and the TBD
            ' reopened below is read from that path. The return value decides whether the rest of
            ' this pass runs.
            t3DSuccess = t3D.ExportWithZGOptions(
                0, 0, 15, -1, -1, 0, bf.FilePath, 0, -1, 0)

            ' The 3D document is released and a collection forced before the TBD written by the
            ' export is opened again.
            EDSL.Controls.FileAccess.ClearCOMObject(t3D)
            GC.Collect()
        Else
            ' Without the 3D model, points and orientations are turned by RotateBaselineGeometry
            ' and saved, and this route sets t3DSuccess to True without a check.
            bgw.ReportProgress(0, rm.GetString("STR_AttemptingRotationWithout3DModel"))

            tbdDoc = New Tbd.TBDDocumentClass
            tbdDoc.open(bf.FilePath)

            Dim tbdBuilding As Tbd.Building = tbdDoc.Building
            RotateBaselineGeometry(tbdBuilding, rotationAngle)

            tbdDoc.save()
            EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc)
            tbdDoc = Nothing
            GC.Collect()
            t3DSuccess = True
        End If

        ' With the copy rotated, it is opened for writing so the baseline geometry and
        ' constructions can be applied and saved.
        If t3DSuccess Then
            ' if T3D was exported, a new .tbd file has been created.
            tbdDoc = New Tbd.TBDDocumentClass
            tbdDoc.open(bf.FilePath)
            Dim tbdBuilding As Tbd.Building = tbdDoc.Building

            bgw.ReportProgress(0, rm.GetString("LBL_AdjustingGeometryAndApplyingConstructions"))

            ' adjust geometry and set constructions
            If Not CreateBaselineGeometry(tbdDoc) Then
                EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc)
                tbdDoc = Nothing
                GC.Collect()
                Return False
            End If

            tbdDoc.save()

            ' Only the 270° pass, the last one CreateBPRM makes, checks for elements without
            ' constructions, so the warning appears at most once per run and is judged on that
            ' file alone.
            If rotationAngle = 270 Then
                If AnyUnassignedBEs(tbdDoc) Then
                    MsgBox(rm.GetString("STR_ConstructionsMissingFromSomeBEs"),
                       MsgBoxStyle.Critical)
                End If

            End If

            EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc)
            tbdDoc = Nothing
            GC.Collect()
            bgw.ReportProgress(0, rm.GetString("LBL_Saving"))

        End If

        Return t3DSuccess

    End Function

    ''' <summary>
    ''' Rotates the building in an open TBD about the origin by rot degrees. Zone surface
    ''' orientations are increased by rot and wrapped below 360, and every point of each room
    ''' surface's face and holes is turned. Shading data is cleared first even when rot is 0 and
    ''' nothing else changes. The caller saves the document.
    ''' </summary>
    Public Sub RotateBaselineGeometry(ByVal tbdBuilding As Tbd.Building, rot As Integer)

        ' clear off any shading data
        tbdBuilding.ClearShadingData()

        ' A rotation of 0 or less leaves geometry and orientations untouched.
        If rot > 0 Then
            Dim tbdZone As Tbd.zone = Nothing
            Dim tbdZoneSurface As Tbd.zoneSurface = Nothing
            Dim tbdPerimeter As Tbd.Perimeter = Nothing
            Dim tbdPolygon As Tbd.Polygon = Nothing
            Dim tbdHolePolygon As Tbd.Polygon = Nothing
            Dim tbdPoint As Tbd.TasPoint = Nothing

            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim k As Integer = 0
            Dim l As Integer = 0
            Dim m As Integer = 0

            Dim tempX As Single = 0
            Dim tempY As Single = 0

            ' loop through zones, changing orientation of surfaces, room surfaces, and points
            Do While Not tbdBuilding.GetZone(i) Is Nothing
                tbdZone = tbdBuilding.GetZone(i)

                j = 0
                Do While Not tbdZone.GetSurface(j) Is Nothing
                    tbdZoneSurface = tbdZone.GetSurface(j)
                    ' Orientation wraps once. For example, 300 + 90 = 390 is stored as 30.
                    tbdZoneSurface.orientation += rot
                    If tbdZoneSurface.orientation >= 360 Then
                        tbdZoneSurface.orientation -= 360
                    End If

                    k = 0

                    ' loop through room surfaces, changing points
                    Do While Not tbdZoneSurface.GetRoomSurface(k) Is Nothing
                        ' A room surface whose perimeter or face is missing is skipped, but k
                        ' still advances so the loop ends.
                        tbdPerimeter = tbdZoneSurface.GetRoomSurface(k).GetPerimeter()
                        If tbdPerimeter Is Nothing OrElse tbdPerimeter.GetFace() Is Nothing Then
                            k += 1
                        Else
                            tbdPolygon = tbdPerimeter.GetFace()

                            l = 0
                            Do While Not tbdPolygon.GetPoint(l) Is Nothing
                                tbdPoint = tbdPolygon.GetPoint(l)
                                tempX = tbdPoint.x
                                tempY = tbdPoint.y

                                ' Points are turned clockwise as seen from above with y pointing
                                ' up. For 90, (x, y) becomes (y, -x), so (10, 0) goes to (0, -10);
                                ' 180 negates both. Other rot values leave points unchanged while
                                ' the orientation still changes, and z is never touched.
                                Select Case rot
                                    Case 90
                                        tbdPoint.x = tempY
                                        tbdPoint.y = -tempX
                                    Case 180
                                        tbdPoint.x = -tempX
                                        tbdPoint.y = -tempY
                                    Case 270
                                        tbdPoint.x = -tempY
                                        tbdPoint.y = tempX
                                End Select
                                l += 1
                            Loop

                            m = 0
                            ' Hole polygons get the same transform as the face, so they keep their
                            ' place inside it.
                            Do While Not tbdPerimeter.GetHole(m) Is Nothing
                                tbdHolePolygon = tbdPerimeter.GetHole(m)
                                l = 0
                                Do While Not tbdHolePolygon.GetPoint(l) Is Nothing
                                    tbdPoint = tbdHolePolygon.GetPoint(l)
                                    tempX = tbdPoint.x
                                    tempY = tbdPoint.y

                                    Select Case rot
                                        Case 90
                                            tbdPoint.x = tempY
                                            tbdPoint.y = -tempX
                                        Case 180
                                            tbdPoint.x = -tempX
                                            tbdPoint.y = -tempY
                                        Case 270
                                            tbdPoint.x = -tempY
                                            tbdPoint.y = tempX
                                    End Select
                                    l += 1
                                Loop
                                m += 1
                            Loop

                            k += 1
                        End If
                    Loop
                    j += 1
                Loop
                i += 1
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Turns the opened baseline copy into the baseline envelope. Returns False if a surface cannot
    ''' be tied to an NPO element, if glazing sits on a surface of the wrong tilt, or if the user
    ''' cancels the unset-type warning. The order matters: NPO surfaces are rebuilt first because
    ''' SetBuildingElements looks them up by GUID and fills Building.SurfDict; the caps need the
    ''' baseline arrays SetBuildingElements fills; SetConstructions needs every baseline element
    ''' created; DeleteUnused runs last so replaced elements go.
    ''' </summary>
    Public Function CreateBaselineGeometry(ByVal tbdDoc As Tbd.TBDDocument) As Boolean

        ' loads zones and surfaces information into NPO objects
        Dim tbdBuilding As Tbd.Building = tbdDoc.Building

        Dim i, j As Integer

        Dim tbdZone As Tbd.zone
        Dim tbdZoneSurface As Tbd.zoneSurface
        Dim tbdBuildingElement As Tbd.buildingElement
        Dim npoSurface As npoData.Surface
        Dim npoZone As npoData.Zone
        Dim npoBuildingElement As npoData.BuildingElement
        Dim SurfaceName As String

        Dim AreaFt As Double
        Dim surfTot As Double = 0 ' total wall surface area of a specific area type
        Dim WinTot As Double = 0 ' total window area for a specific area type
        Dim RoofTot As Double = 0 ' total roof area for a specific area type
        Dim skylightTot As Double = 0 ' total skylight area for a specific area type

        Dim weightedFenestrationArea As Double
        Dim fenestrationArea As Double
        Dim weightedSkylightArea As Double
        Dim skylightArea As Double

        Dim windowCapExceeded As Boolean
        Dim skylightCapExceeded As Boolean

        ' This runs once per rotation against the same NPO Building, so surface lists and SurfDict
        ' are emptied first; without that, each pass would add its surfaces again on top of the
        ' last.
        For Each npoBuildingElement In Building.BuildingElements
            npoBuildingElement.Surfaces.Clear()
        Next

        For Each npoZone In Building.Zones
            npoZone.Surfaces.Clear()
        Next

        Building.SurfDict.Clear()

        i = 0
        Do While Not tbdBuilding.GetZone(i) Is Nothing
            tbdZone = tbdBuilding.GetZone(i)

            ' NPO zones are found by GUID, so the copy must carry the zone GUIDs that LoadTBDData
            ' saw.
            npoZone = Building.ZoneByGUID(tbdZone.GUID)

            j = 0
            Do While Not tbdZone.GetSurface(j) Is Nothing
                tbdZoneSurface = tbdZone.GetSurface(j)

                npoSurface = New npoData.Surface
                npoSurface.Number = tbdZoneSurface.number
                npoSurface.Zone = npoZone
                npoSurface.GUID = tbdZoneSurface.GUID
                ' The surface type comes from the TBD surface type and the zone's space type and
                ' category. The area is taken from the copy after rotation or re-export.
                npoSurface.SurfaceType = DetermineSurfaceType(tbdZoneSurface, npoZone)

                npoSurface.area = tbdZoneSurface.area
                npoZone.Surfaces.Add(npoSurface)

                tbdBuildingElement = tbdZoneSurface.buildingElement
                npoBuildingElement = Building.BEByGUID(tbdBuildingElement.GUID)

                ' When no element has the TBD element's GUID, its name is stripped of '-exposed',
                ' '-exponiert' or '-esposto' and each suffixed form is looked up. For example,
                ' 'Wall-exposed' is stripped to 'Wall', then 'Wall-exposed', 'Wall-exponiert' and
                ' 'Wall-esposto' are tried. A hit means the element came back under a new GUID and
                ' name, which is treated as fatal; no hit falls through to the error below.
                If npoBuildingElement Is Nothing Then ' no npo BE can be found by GUID, check 3D model merge

                    SurfaceName = tbdBuildingElement.name
                    SurfaceName = SurfaceName.Replace("-exposed", "")
                    SurfaceName = SurfaceName.Replace("-exponiert", "")
                    SurfaceName = SurfaceName.Replace("-esposto", "")
                    npoBuildingElement = Building.BEByName(String.Format("{0}-exposed", SurfaceName))
                    If npoBuildingElement Is Nothing Then
                        npoBuildingElement = Building.BEByName(String.Format("{0}-exponiert", SurfaceName))
                        If npoBuildingElement Is Nothing Then
                            npoBuildingElement = Building.BEByName(String.Format("{0}-esposto", SurfaceName))
                        End If
                    End If
                    If npoBuildingElement IsNot Nothing Then
                        ' the surface from the 3D model merge
                        MsgBox(FmtStr("FMT_BEChangedGUIDandName",
                                                npoBuildingElement.Name,
                                                tbdBuildingElement.name), MsgBoxStyle.Critical)

                        Return False
                    End If
                End If

                If npoBuildingElement IsNot Nothing Then
                    npoBuildingElement.Surfaces.Add(npoSurface)
                Else
                    MsgBox(rm.GetString("STR_3DBENotInTBDError"),
                           MsgBoxStyle.Critical)
                    Return False
                End If

                j += 1
            Loop

            i += 1
        Loop

        ' Proposed U-values are taken here, before SetBuildingElements replaces the elements, so
        ' they describe the original envelope.
        If bCalcUValues Then
            CalcProposedUValue(tbdBuilding)
        End If

        SetBuildingElements(tbdBuilding)

        Dim BEtype As String = ""
        Dim bBETypeUnset As Boolean = False

        ' Caps are worked out separately for each building area type, over the surfaces
        ' SetBuildingElements grouped under that type in SurfDict.
        For Each kvp As KeyValuePair(Of BuildingAreaType, Collection(Of Surface)) In Building.SurfDict

            skylightTot = 0
            RoofTot = 0
            WinTot = 0
            surfTot = 0
            windowCapExceeded = False
            skylightCapExceeded = False

            Dim WWR As Double
            Dim SkyRAdv As Double

            ' For example, under reg2010 a 45% glazed facade is capped at 40% and roof glazing at
            ' 5%. Other years take WWR from Zone.BuildingAreaTypeToWWR and cap skylights at 3%.
            Select Case WzdGeometryRegYear
                Case regYear.reg2013, regYear.reg2010
                    WWR = 0.4
                    SkyRAdv = 0.05
                Case Else
                    WWR = Zone.BuildingAreaTypeToWWR(kvp.Key)
                    SkyRAdv = 0.03
            End Select

            For Each npoSurface In kvp.Value ' building area type loop

                ' A surface SetBuildingElements did not reach has no tbdSurface and is skipped
                ' here and in the later passes.
                If npoSurface.tbdSurface Is Nothing Then Continue For

                tbdZoneSurface = npoSurface.tbdSurface
                tbdBuildingElement = tbdZoneSurface.buildingElement
                SurfaceName = tbdBuildingElement.name

                ' Only exterior and semi-exterior surfaces count towards the ratios and take part
                ' in the reductions.
                If Not (npoSurface.SurfaceType = SurfaceType.ExteriorNonRes OrElse npoSurface.SurfaceType = SurfaceType.ExteriorRes OrElse npoSurface.SurfaceType = SurfaceType.SemiExterior) Then Continue For

                ' do not touch zone surfaces with building elements that are not proper skylights
                ' or vertical fenestration

                If tbdZoneSurface.type = Tbd.SurfaceType.stWall Then
                    ' Only stWall surfaces are measured. A tilt of 60 to 120 counts as wall and 0
                    ' to under 60 as roof, while downward tilts over 120 are ignored.
                    If tbdZoneSurface.inclination >= 60 AndAlso tbdZoneSurface.inclination <= 120 Then

                        AreaFt = 0
                        ' The ratios use GetExternalArea rather than the plain surface area.
                        AreaFt = GetExternalArea(tbdZoneSurface)

                        ' Elements are compared by reference with the baseline arrays, so a
                        ' surface counts as glazing only once SetBuildingElements has moved it
                        ' onto a baseline window element. Every measured wall surface, glazed or
                        ' not, adds to surfTot, so the ratio is glazing over gross wall.
                        If (tbdBuildingElement Is baselineWinNonMetal(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineWinMetalCurtainWallStoreFront(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineWinMetalEntrance(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineWinMetalOther(npoSurface.SurfaceType)) Then

                            WinTot += AreaFt
                        ElseIf (tbdBuildingElement Is baselineSkyCurbGlass(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineSkyCurbPlastic(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineSkyNoCurbAll(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineSkyAllTypes(npoSurface.SurfaceType)) Then
                            ' A skylight element on a near-vertical surface is reported with its
                            ' zone, number, element name and tilt, and the pass stops.
                            MsgBox(FmtStr("FMT_ErrorBadSurfaceAssignment", npoSurface.Zone.Name, tbdZoneSurface.number, SurfaceName, tbdZoneSurface.inclination), MsgBoxStyle.Critical)
                            Return False
                        End If
                        surfTot += AreaFt

                    ElseIf tbdZoneSurface.inclination < 60 AndAlso tbdZoneSurface.inclination >= 0 Then

                        ' Same measurement for tilted surfaces: skylight area adds to skylightTot,
                        ' and every roof-tilt surface adds to RoofTot.
                        AreaFt = 0
                        AreaFt = GetExternalArea(tbdZoneSurface)

                        If (tbdBuildingElement Is baselineSkyCurbGlass(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineSkyCurbPlastic(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineSkyNoCurbAll(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineSkyAllTypes(npoSurface.SurfaceType)) Then
                            skylightTot += AreaFt
                        ElseIf (tbdBuildingElement Is baselineWinNonMetal(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineWinMetalCurtainWallStoreFront(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineWinMetalEntrance(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineWinMetalOther(npoSurface.SurfaceType)) Then
                            MsgBox(FmtStr("FMT_ErrorBadSurfaceAssignment", npoSurface.Zone.Name, tbdZoneSurface.number, SurfaceName, tbdZoneSurface.inclination), MsgBoxStyle.Critical)
                            Return False
                        End If
                        RoofTot += AreaFt
                    End If
                End If
            Next

            ' For example, 500 of glazing on 1000 of gross wall gives 0.5. With WWR 0.4 the factor
            ' is 0.4 / 0.5 = 0.8, proposedWindowArea is 50 and baselineWindowArea is 40. With no
            ' wall area no cap is applied.
            If surfTot = 0 Then
                windowCapExceeded = False
            Else
                weightedFenestrationArea = WinTot / surfTot
                proposedWindowArea = weightedFenestrationArea * 100
                baselineWindowArea = weightedFenestrationArea * 100

                If weightedFenestrationArea > WWR Then
                    fenestrationArea = WWR / weightedFenestrationArea
                    baselineWindowArea = WWR * 100
                    windowCapExceeded = True
                End If
            End If

            bTwoPercent = False 'reset
            ' For example, 30 of skylight on 1000 of roof gives 0.03, so bTwoPercent is False. The
            ' cap test is strictly greater, so with SkyRAdv 0.03 no reduction follows, and with
            ' 0.05 none either.
            If RoofTot = 0 Then
                skylightCapExceeded = False
            Else
                weightedSkylightArea = skylightTot / RoofTot
                proposedRooflightArea = weightedSkylightArea * 100
                baselineRooflightArea = weightedSkylightArea * 100
                ' A share of exactly 2% still counts as two percent, because the test is strictly
                ' greater than 0.02.
                If weightedSkylightArea > 0.02 Then bTwoPercent = False Else bTwoPercent = True
                If weightedSkylightArea > SkyRAdv Then
                    skylightArea = SkyRAdv / weightedSkylightArea
                    baselineRooflightArea = SkyRAdv * 100

                    skylightCapExceeded = True
                End If
            End If

            ' The list of surfaces on non-baseline elements is rebuilt for each area type.
            bBETypeUnset = False
            BEtype = ""

            Dim nspbChgCount As Integer = 0
            Dim winPercent As Double

            ' if a window or skylight cap is exceeded, reduce the glazed areas
            If windowCapExceeded OrElse skylightCapExceeded Then
                ' A second pass over the same surfaces cuts glazed areas only when one of the caps
                ' was exceeded above.
                For Each npoSurface In kvp.Value
                    If npoSurface.tbdSurface Is Nothing Then Continue For

                    tbdZoneSurface = npoSurface.tbdSurface
                    tbdZone = npoSurface.Zone.tbdZone
                    tbdBuildingElement = tbdZoneSurface.buildingElement
                    SurfaceName = tbdBuildingElement.name

                    If Not (npoSurface.SurfaceType = SurfaceType.ExteriorNonRes OrElse npoSurface.SurfaceType = SurfaceType.ExteriorRes OrElse npoSurface.SurfaceType = SurfaceType.SemiExterior) Then Continue For

                    'Do not touch zone surfaces with building elements that are not proper skylights or vertical fenestration
                    If tbdZoneSurface.type = Tbd.SurfaceType.stWall Then
                        ' baselineBEcheck separates surfaces already on a baseline element from
                        ' ones still on their own element. The latter are not resized; the first
                        ' 15 of them per area type are listed for the warning below.
                        If baselineBEcheck(tbdBuildingElement, npoSurface) Then
                            If (tbdBuildingElement Is baselineWinNonMetal(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineWinMetalCurtainWallStoreFront(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineWinMetalEntrance(npoSurface.SurfaceType)) _
            OrElse (tbdBuildingElement Is baselineWinMetalOther(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineSkyCurbGlass(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineSkyCurbPlastic(npoSurface.SurfaceType)) _
            OrElse (tbdBuildingElement Is baselineSkyNoCurbAll(npoSurface.SurfaceType)) OrElse (tbdBuildingElement Is baselineSkyAllTypes(npoSurface.SurfaceType)) Then

                                ' A wall is cut only if its kept area, area × factor, exceeds
                                ' 0.05. For example, area 0.06 with factor 0.8 keeps 0.048 and is
                                ' left as it is. The isWall flag sends the removed part to the
                                ' baseline wall element.
                                If tbdZoneSurface.inclination >= 60 AndAlso tbdZoneSurface.inclination <= 120 Then
                                    'wall surface
                                    If windowCapExceeded AndAlso tbdZoneSurface.area * fenestrationArea > 0.05 Then
                                        ' ReduceSurfArea shrinks the glazing and gives the
                                        ' remainder to an opaque baseline wall, lowering the area
                                        ' type's glazing ratio towards the cap.
                                        ReduceSurfArea(tbdZoneSurface,
                                                       fenestrationArea,
                                                       True,
                                                       npoSurface, tbdBuilding)
                                    End If
                                ElseIf tbdZoneSurface.inclination < 60 AndAlso tbdZoneSurface.inclination >= 0 Then
                                    'Check building elements that are below 60 degrees

                                    If skylightCapExceeded = True AndAlso tbdZoneSurface.area * skylightArea > 0.05 Then
                                        ' Same for skylights, with the remainder given to the
                                        ' baseline roof.
                                        ReduceSurfArea(tbdZoneSurface,
                                                       skylightArea,
                                                       False,
                                                       npoSurface, tbdBuilding)
                                    End If
                                End If
                            End If
                        Else
                            bBETypeUnset = True
                            If nspbChgCount < 15 Then
                                BEtype = BEtype & String.Format(rm.GetString("FMT_ZoneNameSurfaceNumBEName"), npoSurface.Zone.Name, npoSurface.Number, SurfaceName) & vbNewLine
                                nspbChgCount += 1
                            End If
                        End If
                    End If
                Next
            End If

            ' assign appropriate building elements

            If WzdGeometryRegYear = regYear.reg2016 Then
                ' For reg2016, all glazing of an area type moves to one window-band element,
                ' chosen by the area type's window percentage; when the cap was exceeded, WWR ×
                ' 100 is used instead.
                winPercent = weightedFenestrationArea * 100
                If windowCapExceeded = True Then winPercent = WWR * 100

                ' round fenestration percent
                winPercent = Math.Round(winPercent, 1)

                ' Percentages are rounded to one decimal before banding. For example, 25.04
                ' becomes 25.0 and falls in the 20–30 band; 10.1 fails the first test and lands in
                ' 10–20; 0 matches no band and the surface keeps its element.
                For Each npoSurface In kvp.Value

                    If npoSurface.tbdSurface Is Nothing Then Continue For

                    tbdZoneSurface = npoSurface.tbdSurface
                    tbdZone = npoSurface.Zone.tbdZone
                    tbdBuildingElement = tbdZoneSurface.buildingElement
                    SurfaceName = tbdBuildingElement.name

                    If Not (npoSurface.SurfaceType = SurfaceType.ExteriorNonRes OrElse npoSurface.SurfaceType = SurfaceType.ExteriorRes OrElse npoSurface.SurfaceType = SurfaceType.SemiExterior) Then Continue For

                    'Do not touch zone surfaces with building elements that are not proper skylights or vertical fenestration

                    If tbdZoneSurface.type = Tbd.SurfaceType.stWall Then
                        If baselineBEcheck(tbdBuildingElement, npoSurface) Then
                            If (tbdBuildingElement Is baselineWinNonMetal(npoSurface.SurfaceType)) OrElse _
                                (tbdBuildingElement Is baselineWinMetalCurtainWallStoreFront(npoSurface.SurfaceType)) OrElse _
                                (tbdBuildingElement Is baselineWinMetalEntrance(npoSurface.SurfaceType)) OrElse _
                                (tbdBuildingElement Is baselineWinMetalOther(npoSurface.SurfaceType)) OrElse _
                                (tbdBuildingElement Is baselineSkyCurbGlass(npoSurface.SurfaceType)) OrElse _
                                (tbdBuildingElement Is baselineSkyCurbPlastic(npoSurface.SurfaceType)) OrElse _
                                (tbdBuildingElement Is baselineSkyNoCurbAll(npoSurface.SurfaceType)) OrElse _
                                (tbdBuildingElement Is baselineSkyAllTypes(npoSurface.SurfaceType)) Then

                                If tbdZoneSurface.inclination >= 60 AndAlso tbdZoneSurface.inclination <= 120 Then


                                    ' The band depends only on the area type's percentage, so
                                    ' every glazing surface of that area type gets the same band
                                    ' element.
                                    If winPercent > 0 And winPercent < 10.1 Then
                                        If baselineWin0to10(npoSurface.SurfaceType) Is Nothing Then
                                            baselineWin0to10(npoSurface.SurfaceType) = tbdBuilding.AddBuildingElement()
                                            baselineWin0to10(npoSurface.SurfaceType).name =
                                                String.Format(rm.GetString("FMT_BaselineWin0to10"),
                                                              Surface.SurfaceTypeToString(npoSurface.SurfaceType))
                                            baselineWin0to10(npoSurface.SurfaceType).colour =
                                                RGB(120, 120, 60)
                                            baselineWin0to10(npoSurface.SurfaceType).BEType =
                                                Tbd.BuildingElementType.betVerticalGlazing
                                        End If

                                        tbdZoneSurface.buildingElement = baselineWin0to10(npoSurface.SurfaceType)
                                    ElseIf winPercent > 10 And winPercent < 20.1 Then
                                        If baselineWin10to20(npoSurface.SurfaceType) Is Nothing Then
                                            baselineWin10to20(npoSurface.SurfaceType) = tbdBuilding.AddBuildingElement()
                                            baselineWin10to20(npoSurface.SurfaceType).name =
                                                String.Format(rm.GetString("FMT_BaselineWin10to20"),
                                                              Surface.SurfaceTypeToString(npoSurface.SurfaceType))
                                            baselineWin10to20(npoSurface.SurfaceType).colour =
                                                RGB(120, 120, 60)
                                            baselineWin10to20(npoSurface.SurfaceType).BEType =
                                                Tbd.BuildingElementType.betVerticalGlazing
                                        End If

                                        tbdZoneSurface.buildingElement = baselineWin10to20(npoSurface.SurfaceType)
                                    ElseIf winPercent > 20 And winPercent < 30.1 Then
                                        If baselineWin20to30(npoSurface.SurfaceType) Is Nothing Then
                                            baselineWin20to30(npoSurface.SurfaceType) = tbdBuilding.AddBuildingElement()
                                            baselineWin20to30(npoSurface.SurfaceType).name =
                                                String.Format(rm.GetString("FMT_BaselineWin20to30"),
                                                              Surface.SurfaceTypeToString(npoSurface.SurfaceType))
                                            baselineWin20to30(npoSurface.SurfaceType).colour =
                                                RGB(120, 120, 60)
                                            baselineWin20to30(npoSurface.SurfaceType).BEType =
                                                Tbd.BuildingElementType.betVerticalGlazing
                                        End If

                                        tbdZoneSurface.buildingElement = baselineWin20to30(npoSurface.SurfaceType)
                                    ElseIf winPercent > 30 Then
                                        If baselineWin30to40(npoSurface.SurfaceType) Is Nothing Then
                                            baselineWin30to40(npoSurface.SurfaceType) = tbdBuilding.AddBuildingElement()
                                            baselineWin30to40(npoSurface.SurfaceType).name =
                                                String.Format(rm.GetString("FMT_BaselineWin30to40"),
                                                              Surface.SurfaceTypeToString(npoSurface.SurfaceType))
                                            baselineWin30to40(npoSurface.SurfaceType).colour =
                                                RGB(120, 120, 60)
                                            baselineWin30to40(npoSurface.SurfaceType).BEType =
                                                Tbd.BuildingElementType.betVerticalGlazing

                                        End If

                                        tbdZoneSurface.buildingElement = baselineWin30to40(npoSurface.SurfaceType)

                                    End If

                                    ' skylight building elements (0 to below 60 degree tilt)

                                ElseIf tbdZoneSurface.inclination < 60 AndAlso tbdZoneSurface.inclination >= 0 Then

                                    ' The skylight band comes from bTwoPercent, as set for this
                                    ' same area type above.
                                    If bTwoPercent Then

                                        If baselineSkyAllTypes0to2(npoSurface.SurfaceType) Is Nothing Then
                                            baselineSkyAllTypes0to2(npoSurface.SurfaceType) = tbdBuilding.AddBuildingElement()
                                            baselineSkyAllTypes0to2(npoSurface.SurfaceType).name =
                                                String.Format(rm.GetString("FMT_BaselineSkylightAllSurfaceType0to2"),
                                                              Surface.SurfaceTypeToString(npoSurface.SurfaceType))
                                            baselineSkyAllTypes0to2(npoSurface.SurfaceType).colour =
                                                RGB(120, 120, 60)
                                            baselineSkyAllTypes0to2(npoSurface.SurfaceType).BEType =
                                                Tbd.BuildingElementType.betSkylightWithCurbMisc
                                        End If

                                        tbdZoneSurface.buildingElement = baselineSkyAllTypes0to2(npoSurface.SurfaceType)
                                    Else

                                        ' same here but for more than 2% of roof

                                        If baselineSkyAllTypes2Plus(npoSurface.SurfaceType) Is Nothing Then
                                            baselineSkyAllTypes2Plus(npoSurface.SurfaceType) = tbdBuilding.AddBuildingElement()
                                            baselineSkyAllTypes2Plus(npoSurface.SurfaceType).name =
                                                String.Format(rm.GetString("FMT_BaselineSkylightAllSurfaceType2plus"),
                                                              Surface.SurfaceTypeToString(npoSurface.SurfaceType))
                                            baselineSkyAllTypes2Plus(npoSurface.SurfaceType).colour =
                                                RGB(120, 120, 60)
                                            baselineSkyAllTypes2Plus(npoSurface.SurfaceType).BEType =
                                                Tbd.BuildingElementType.betSkylightWithCurbMisc

                                        End If

                                        tbdZoneSurface.buildingElement = baselineSkyAllTypes2Plus(npoSurface.SurfaceType)

                                    End If

                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next


        ' OK carries on with the listed surfaces left on their own elements. Cancel returns False
        ' before constructions are set or the file is saved.
        If bBETypeUnset Then
            If MsgBox(rm.GetString("STR_ErrorExternalSurfaceBuildingElementTypeUnset") & vbNewLine & BEtype,
                      MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Return False
            Else
                'continue anyway .. Nothing more can be done

            End If
        End If

        ' apply constructions saved in TCD to baseline building
        SetConstructions(tbdBuilding)


        ' Baseline U-values need the constructions just assigned, and they are read before
        ' DeleteUnused removes anything.
        If bCalcUValues Then
            CalcBaselineUValue()
        End If
        ' Elements that were replaced no longer carry surfaces, so DeleteUnused can remove them
        ' along with their constructions.
        DeleteUnused(tbdDoc)

        Return True
    End Function

    ''' <summary>
    ''' Returns True if any non-ghost element has no construction. The loop runs to GetBECount
    ''' rather than walking until Nothing.
    ''' </summary>
    Public Function AnyUnassignedBEs(ByVal tbdDoc As Tbd.TBDDocument) As Boolean
        Dim tbdBuilding As Tbd.Building = tbdDoc.Building

        Dim tbdBE As Tbd.buildingElement
        For i As Integer = 0 To tbdBuilding.GetBECount() - 1
            tbdBE = tbdBuilding.GetBuildingElement(i)
            If Not tbdBE.ghost Then ' -1 is ghost
                If tbdBE.GetConstruction() Is Nothing Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Removes building elements no zone surface uses and constructions no remaining element uses.
    ''' It renames all of them 'to_delete' and then deletes by that name in one call.
    ''' </summary>
    Public Sub DeleteUnused(ByVal tbdDoc As Tbd.TBDDocument)
        ' deletes unused constructions and building elements
        Dim dict As system.Collections.Generic.Dictionary(Of Tbd.Construction, Boolean) =
            New system.Collections.Generic.Dictionary(Of tbd.Construction, Boolean)

        Dim tbdBuilding As Tbd.Building = tbdDoc.Building
        Dim tbdBuildingElement As Tbd.buildingElement = Nothing
        Dim tbdConstruction As Tbd.Construction

        Dim i As Integer

        ' Every construction starts as unused and is marked used by the element pass below.
        i = 0
        Do While Not tbdBuilding.GetConstruction(i) Is Nothing
            tbdConstruction = tbdBuilding.GetConstruction(i)
            dict.Add(tbdConstruction, False)
            i += 1
        Loop

        i = 0
        Do While i <= tbdBuilding.GetBECount - 1
            tbdBuildingElement = tbdBuilding.GetBuildingElement(i)

            ' A non-ghost element with no zone surfaces at index 1 is marked for deletion, and its
            ' construction is not marked used. A construction referenced only by such elements is
            ' therefore deleted too, while ghost elements keep theirs.
            If (tbdBuildingElement.zoneSurfaces(1) Is Nothing) And Not tbdBuildingElement.ghost = -1 Then
                tbdBuildingElement.name = "to_delete"
            Else
                If Not tbdBuildingElement.GetConstruction Is Nothing Then
                    tbdConstruction = tbdBuildingElement.GetConstruction
                    If dict.ContainsKey(tbdConstruction) Then dict(tbdConstruction) = True
                End If
            End If

            i += 1
        Loop

        For Each kvp As KeyValuePair(Of Tbd.Construction, Boolean) In dict
            tbdConstruction = kvp.Key
            If Not kvp.Value Then
                tbdConstruction.name = "to_delete"
            End If
        Next

        ' Depends on DeleteObjectByName removing the objects carrying this name; objects already
        ' named 'to_delete' share that name.
        tbdDoc.DeleteObjectByName("to_delete")

    End Sub

    ''' <summary>
    ''' Classifies a TBD zone surface from its TBD type and the space type and category of its zone,
    ''' and for stCircumstance also of the linked zone. TBD types not handled, and space types
    ''' outside the listed ones, leave it Unassigned.
    ''' </summary>
    Public Function DetermineSurfaceType(
        ByVal tbdSurface As Tbd.zoneSurface, ByVal npoZone As Zone) As SurfaceType

        Dim surfType As SurfaceType = SurfaceType.Unassigned

        ' determine surface type
        Select Case tbdSurface.type

            ' In a conditioned zone an stWall surface is exterior, residential or not by zone
            ' category. In a semiheated zone it is semi-exterior, and in unconditioned or
            ' ventilated zones it is internal.
            Case Global.TBD.SurfaceType.stWall

                Select Case npoZone.SpaceType

                    Case SpaceType.Conditioned
                        If npoZone.ZoneCategory = ZoneCategory.NonResidential Then
                            surfType = SurfaceType.ExteriorNonRes
                        Else
                            surfType = SurfaceType.ExteriorRes
                        End If

                    Case SpaceType.Semiheated
                        surfType = SurfaceType.SemiExterior

                    Case SpaceType.Unconditioned, SpaceType.Ventilated
                        surfType = SurfaceType.Internal

                End Select

            ' stSurfaceLoss is exterior whatever the zone's space type; only the zone category
            ' picks residential or nonresidential.
            Case Global.TBD.SurfaceType.stSurfaceLoss
                If npoZone.ZoneCategory = ZoneCategory.NonResidential Then
                    surfType = SurfaceType.ExteriorNonRes
                Else
                    surfType = SurfaceType.ExteriorRes
                End If

            Case Global.TBD.SurfaceType.stLink
                surfType = SurfaceType.Internal

            Case Global.TBD.SurfaceType.stCircumstance
                ' this is a tricky one ...

                '    LINK to conditioned zone - semiexterior
                '    LINK to semiheated zone - semiexterior
                '    LINK to unconditioned zone - semiexterior
                '    LINK to ventilated zone - exteriorres or nonres
                '    LINK to same type - internal

                Dim tbdLinkZone As Tbd.zone =
                    (tbdSurface.linkSurface.zone)
                ' The linked zone is reached through the link surface's zone and found in the NPO
                ' model by its GUID.
                Dim npoLinkZone As npoData.Zone =
                    Building.ZoneByGUID(tbdLinkZone.GUID)
                ' If the linked zone is not in the npo model, the user is told and the
                ' surface stays unassigned.
                If npoLinkZone Is Nothing Then
                    MsgBox(rm.GetString("STR_3DZonesNotInTBDError"), MsgBoxStyle.Critical)
                    Return surfType
                End If

                ' The tests are symmetric in the two zones. For example, a conditioned
                ' nonresidential zone linked to a ventilated zone gets ExteriorNonRes. Seen from
                ' the ventilated side, the surface takes the ventilated zone's own category. Pairs
                ' of the same space type are internal.
                If npoZone.SpaceType = SpaceType.Conditioned AndAlso
                    npoLinkZone.SpaceType = SpaceType.Conditioned Then
                    surfType = SurfaceType.Internal

                ElseIf (npoZone.SpaceType = SpaceType.Conditioned AndAlso npoLinkZone.SpaceType = SpaceType.Semiheated) OrElse
                    (npoZone.SpaceType = SpaceType.Semiheated AndAlso npoLinkZone.SpaceType = SpaceType.Conditioned) Then

                    surfType = SurfaceType.SemiExterior

                ElseIf (npoZone.SpaceType = SpaceType.Conditioned AndAlso npoLinkZone.SpaceType = SpaceType.Unconditioned) OrElse
                    (npoZone.SpaceType = SpaceType.Unconditioned AndAlso npoLinkZone.SpaceType = SpaceType.Conditioned) Then

                    surfType = SurfaceType.SemiExterior

                ElseIf (npoZone.SpaceType = SpaceType.Conditioned AndAlso npoLinkZone.SpaceType = SpaceType.Ventilated) OrElse
                    (npoZone.SpaceType = SpaceType.Ventilated AndAlso npoLinkZone.SpaceType = SpaceType.Conditioned) Then

                    If npoZone.ZoneCategory = ZoneCategory.NonResidential Then
                        surfType = SurfaceType.ExteriorNonRes
                    Else
                        surfType = SurfaceType.ExteriorRes
                    End If

                ElseIf npoZone.SpaceType = SpaceType.Semiheated AndAlso npoLinkZone.SpaceType = SpaceType.Semiheated Then
                    surfType = SurfaceType.Internal

                ElseIf (npoZone.SpaceType = SpaceType.Semiheated AndAlso npoLinkZone.SpaceType = SpaceType.Unconditioned) OrElse
                    (npoZone.SpaceType = SpaceType.Unconditioned AndAlso npoLinkZone.SpaceType = SpaceType.Semiheated) Then

                    surfType = SurfaceType.SemiExterior

                ElseIf (npoZone.SpaceType = SpaceType.Semiheated AndAlso npoLinkZone.SpaceType = SpaceType.Ventilated) OrElse
                    (npoZone.SpaceType = SpaceType.Ventilated AndAlso npoLinkZone.SpaceType = SpaceType.Semiheated) Then

                    surfType = SurfaceType.SemiExterior

                ElseIf npoZone.SpaceType = SpaceType.Unconditioned AndAlso npoLinkZone.SpaceType = SpaceType.Unconditioned Then
                    surfType = SurfaceType.Internal

                ElseIf (npoZone.SpaceType = SpaceType.Unconditioned AndAlso npoLinkZone.SpaceType = SpaceType.Ventilated) OrElse
                    (npoZone.SpaceType = SpaceType.Ventilated AndAlso npoLinkZone.SpaceType = SpaceType.Unconditioned) Then

                    surfType = SurfaceType.Internal

                ElseIf npoZone.SpaceType = SpaceType.Ventilated AndAlso
                    npoLinkZone.SpaceType = SpaceType.Ventilated Then
                    surfType = SurfaceType.Internal

                End If


            Case Global.TBD.SurfaceType.stInternal
                surfType = SurfaceType.Internal

        End Select

        Return surfType

    End Function

    ''' <summary>
    ''' Moves surfaces of the baseline copy onto shared baseline elements. For each TBD element with
    ''' an NPO counterpart, each zone surface is matched to its NPO surface and filed in
    ''' Building.SurfDict by the zone's building area type. Exterior or semi-exterior surfaces get
    ''' the baseline element chosen by the NPO element's component type and the surface tilt, and
    ''' internal floors get an interior baseline floor chosen by zone category.
    ''' </summary>
    Public Sub SetBuildingElements(ByVal tbdBuilding As Tbd.Building)

        Dim i As Integer
        Dim j As Integer
        Dim tbdBuildingElement As Tbd.buildingElement
        Dim buildTbdBE As Tbd.buildingElement


        ' Elements in the arrays belong to the previous rotation's document, so every slot is
        ' cleared before this document's elements are created.
        i = 0
        Do
            baselineRoof(i) = Nothing
            baselineWall(i) = Nothing
            baselineFloor(i) = Nothing
            baselineGroundFloor(i) = Nothing
            baselineSwingDoor(i) = Nothing
            baselineNonswingDoor(i) = Nothing
            baselineBelowGradeWall(i) = Nothing
            baselineWinNonMetal(i) = Nothing
            baselineWinMetalCurtainWallStoreFront(i) = Nothing
            baselineWinMetalEntrance(i) = Nothing
            baselineWinMetalOther(i) = Nothing
            baselineSkyCurbGlass(i) = Nothing
            baselineSkyCurbPlastic(i) = Nothing
            baselineSkyNoCurbAll(i) = Nothing
            baselineSkyAllTypes(i) = Nothing

            baselineWin0to10(i) = Nothing
            baselineWin10to20(i) = Nothing
            baselineWin20to30(i) = Nothing
            baselineWin30to40(i) = Nothing
            baselineSkyAllTypes0to2(i) = Nothing
            baselineSkyAllTypes2Plus(i) = Nothing
            i += 1
        Loop Until i = 3

        i = 0
        ' Elements added during this loop may be reached by later indexes. They are processed only
        ' if BEByGUID finds an NPO element for their GUID.
        Do While Not tbdBuilding.GetBuildingElement(i) Is Nothing

            tbdBuildingElement = tbdBuilding.GetBuildingElement(i)

            ' determine if there is an NPO Building Element based on the GUID
            If Building.BEByGUID(tbdBuildingElement.GUID) IsNot Nothing Then

                Dim NpoBE As BuildingElement = Building.BEByGUID(tbdBuildingElement.GUID)

                ' j advances only when the surface keeps its element. The loop relies on a surface
                ' leaving this element's zoneSurfaces once it is given another element, so that
                ' the next surface moves into index j.
                j = 1
                Do While Not tbdBuildingElement.zoneSurfaces(j) Is Nothing
                    buildTbdBE = Nothing

                    Dim surf As Tbd.zoneSurface = tbdBuildingElement.zoneSurfaces(j)

                    ' surfaces move into a dictionary of surfaces by building area type upon first run
                    Dim npoSF As Surface

                    ' The element's default indexer finds the NPO surface by GUID among the
                    ' surfaces CreateBaselineGeometry just attached.
                    npoSF = NpoBE(surf.GUID)

                    Dim col As Collection(Of Surface)
                    ' The first surface of a building area type creates its list, and later ones
                    ' are appended to it.
                    If Not Building.SurfDict.ContainsKey(npoSF.Zone.BuildingAreaType) Then
                        col = New Collection(Of Surface)
                        col.Add(npoSF)
                        Building.SurfDict.Add(npoSF.Zone.BuildingAreaType, col)
                    Else
                        col = Nothing
                        If Building.SurfDict.TryGetValue(npoSF.Zone.BuildingAreaType, col) Then
                            If col IsNot Nothing Then
                                col.Add(npoSF)
                            End If
                        End If
                    End If

                    If npoSF IsNot Nothing Then

                        npoSF.tbdSurface = surf

                        ' Only exterior and semi-exterior surfaces take a baseline element by
                        ' component type; the slot index is the surface type itself.
                        If npoSF.SurfaceType = SurfaceType.ExteriorRes OrElse npoSF.SurfaceType = SurfaceType.ExteriorNonRes OrElse npoSF.SurfaceType = SurfaceType.SemiExterior Then

                            Select Case NpoBE.ComponentType
                                ' A roof-type element on a surface tilted 60 to 120 is treated as
                                ' a wall. Any other tilt, downward ones included, gets the
                                ' baseline roof.
                                Case ComponentType.Roofs_InsulationEntirelyAboveDeck, ComponentType.Roofs_MetalBuilding, ComponentType.Roofs_AtticAndOther

                                    If surf.inclination >= 60 AndAlso surf.inclination <= 120 Then
                                        ' roof that is vertical, treat as wall

                                        If baselineWall(npoSF.SurfaceType) Is Nothing Then
                                            baselineWall(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                            baselineWall(npoSF.SurfaceType).name =
                                                String.Format(rm.GetString("FMT_BaselineWallSurfaceType"),
                                                              Surface.SurfaceTypeToString(
                                                                  npoSF.SurfaceType))
                                            baselineWall(npoSF.SurfaceType).colour =
                                                RGB(255, 180, 0)
                                            baselineWall(npoSF.SurfaceType).BEType =
                                                Tbd.BuildingElementType.betWall
                                        End If
                                        buildTbdBE = baselineWall(npoSF.SurfaceType)
                                    Else


                                        If baselineRoof(npoSF.SurfaceType) Is Nothing Then
                                            baselineRoof(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                            baselineRoof(npoSF.SurfaceType).name =
                                                String.Format(rm.GetString("FMT_BaselineRoofSurfaceType"),
                                                              Surface.SurfaceTypeToString(
                                                                  npoSF.SurfaceType))
                                            baselineRoof(npoSF.SurfaceType).colour =
                                                RGB(255, 128, 128)
                                            baselineRoof(npoSF.SurfaceType).BEType =
                                                Tbd.BuildingElementType.betRoof
                                        End If
                                        buildTbdBE = baselineRoof(npoSF.SurfaceType)
                                    End If

                                Case ComponentType.WallsAboveGrade_Mass, ComponentType.WallsAboveGrade_MetalBuilding, ComponentType.WallsAboveGrade_SteelFramed, ComponentType.WallsAboveGrade_WoodFramedAndOther

                                    ' For wall components, downward tilts over 120 keep their
                                    ' element, 60 to 120 get the baseline wall, and 0 to under 60
                                    ' get the baseline roof.
                                    If surf.inclination > 120 AndAlso surf.inclination <= 180 Then
                                        ' "wall" that faces downwards; left unchanged
                                    ElseIf surf.inclination >= 60 AndAlso surf.inclination <= 120 Then
                                        'It's a wall
                                        If baselineWall(npoSF.SurfaceType) Is Nothing Then
                                            baselineWall(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                            baselineWall(npoSF.SurfaceType).name =
                                                String.Format(rm.GetString("FMT_BaselineWallSurfaceType"),
                                                              Surface.SurfaceTypeToString(
                                                                  npoSF.SurfaceType))
                                            baselineWall(npoSF.SurfaceType).colour =
                                                RGB(255, 180, 0)
                                            baselineWall(npoSF.SurfaceType).BEType =
                                                Tbd.BuildingElementType.betWall
                                        End If
                                        buildTbdBE = baselineWall(npoSF.SurfaceType)
                                    ElseIf surf.inclination < 60 AndAlso surf.inclination >= 0 Then
                                        If baselineRoof(npoSF.SurfaceType) Is Nothing Then
                                            baselineRoof(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                            baselineRoof(npoSF.SurfaceType).name =
                                                String.Format(rm.GetString("FMT_BaselineRoofSurfaceType"),
                                                              Surface.SurfaceTypeToString(
                                                                  npoSF.SurfaceType))
                                            baselineRoof(npoSF.SurfaceType).colour =
                                                RGB(255, 128, 128)
                                            baselineRoof(npoSF.SurfaceType).BEType =
                                                Tbd.BuildingElementType.betRoof
                                        End If
                                        buildTbdBE = baselineRoof(npoSF.SurfaceType)
                                    End If

                                ' Below-grade walls take their baseline element whatever the tilt.
                                Case ComponentType.WallsBelowGrade_BelowGradeWall

                                    If baselineBelowGradeWall(npoSF.SurfaceType) Is Nothing Then
                                        baselineBelowGradeWall(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                        baselineBelowGradeWall(npoSF.SurfaceType).name =
                                            String.Format(rm.GetString("FMT_BaselineBelowGradeWallSurfaceType"),
                                                          Surface.SurfaceTypeToString(
                                                              npoSF.SurfaceType))
                                        baselineBelowGradeWall(npoSF.SurfaceType).colour =
                                            RGB(180, 120, 0)
                                        baselineBelowGradeWall(npoSF.SurfaceType).BEType =
                                            Tbd.BuildingElementType.betBelowGradeWall
                                    End If
                                    buildTbdBE = baselineBelowGradeWall(npoSF.SurfaceType)

                                ' Floor components take the baseline floor, typed as an unheated
                                ' slab, whatever the tilt.
                                Case ComponentType.Floors_Mass, ComponentType.Floors_SteelJoist, ComponentType.Floors_WoodFramedAndOther

                                    If baselineFloor(npoSF.SurfaceType) Is Nothing Then
                                        baselineFloor(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement
                                        baselineFloor(npoSF.SurfaceType).name =
                                            String.Format(rm.GetString("FMT_BaselineFloorSurfaceType"),
                                                          Surface.SurfaceTypeToString(
                                                              npoSF.SurfaceType))
                                        baselineFloor(npoSF.SurfaceType).colour =
                                            RGB(128, 255, 255)
                                        baselineFloor(npoSF.SurfaceType).BEType =
                                            Tbd.BuildingElementType.betUnheatedSlab
                                    End If
                                    buildTbdBE = baselineFloor(npoSF.SurfaceType)

                                Case ComponentType.SlabOnGradeFloors_Unheated, ComponentType.SlabOnGradeFloors_Heated
                                    'Ground Floor
                                    If baselineGroundFloor(npoSF.SurfaceType) Is Nothing Then
                                        baselineGroundFloor(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement
                                        baselineGroundFloor(npoSF.SurfaceType).name =
                                            String.Format(rm.GetString("FMT_BaselineGroundFloorSurfaceType"),
                                                          Surface.SurfaceTypeToString(
                                                              npoSF.SurfaceType))
                                        baselineGroundFloor(npoSF.SurfaceType).colour =
                                            RGB(64, 128, 128)
                                        baselineGroundFloor(npoSF.SurfaceType).BEType =
                                            Tbd.BuildingElementType.betExposedFloor

                                    End If
                                    buildTbdBE = baselineGroundFloor(npoSF.SurfaceType)

                                Case ComponentType.OpaqueDoors_Swinging

                                    If baselineSwingDoor(npoSF.SurfaceType) Is Nothing Then
                                        baselineSwingDoor(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                        baselineSwingDoor(npoSF.SurfaceType).name =
                                            String.Format(rm.GetString("FMT_BaselineSwingDoorSurfaceType"),
                                                          Surface.SurfaceTypeToString(
                                                              npoSF.SurfaceType))
                                        baselineSwingDoor(npoSF.SurfaceType).colour =
                                            RGB(120, 120, 60)
                                        baselineSwingDoor(npoSF.SurfaceType).BEType =
                                            Tbd.BuildingElementType.betDoorMisc
                                    End If
                                    buildTbdBE = baselineSwingDoor(npoSF.SurfaceType)

                                Case ComponentType.OpaqueDoors_NonSwinging

                                    If baselineNonswingDoor(npoSF.SurfaceType) Is Nothing Then
                                        baselineNonswingDoor(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                        baselineNonswingDoor(npoSF.SurfaceType).name =
                                            String.Format(rm.GetString("FMT_BaselineNonswingDoorSurfaceType"),
                                                          Surface.SurfaceTypeToString(
                                                              npoSF.SurfaceType))
                                        baselineNonswingDoor(npoSF.SurfaceType).colour =
                                            RGB(120, 120, 60)
                                        baselineNonswingDoor(npoSF.SurfaceType).BEType =
                                            Tbd.BuildingElementType.betDoorMisc
                                    End If
                                    buildTbdBE = baselineNonswingDoor(npoSF.SurfaceType)

                                Case ComponentType.VerticalGlazing_NonMetalFraming_All

                                    If baselineWinNonMetal(npoSF.SurfaceType) Is Nothing Then
                                        baselineWinNonMetal(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                        baselineWinNonMetal(npoSF.SurfaceType).name =
                                            String.Format(rm.GetString("FMT_BaselineVerticalGlazingNonmetalFramingAllSurfaceType"),
                                                          Surface.SurfaceTypeToString(
                                                              npoSF.SurfaceType))
                                        baselineWinNonMetal(npoSF.SurfaceType).colour =
                                            RGB(0, 0, 255)
                                        baselineWinNonMetal(npoSF.SurfaceType).BEType =
                                            Tbd.BuildingElementType.betVerticalGlazing
                                    End If
                                    buildTbdBE = baselineWinNonMetal(npoSF.SurfaceType)


                                Case ComponentType.VerticalGlazing_MetalFraming_CurtainWall_StoreFront
                                    If baselineWinMetalCurtainWallStoreFront(npoSF.SurfaceType) Is Nothing Then
                                        baselineWinMetalCurtainWallStoreFront(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                        baselineWinMetalCurtainWallStoreFront(npoSF.SurfaceType).name =
                                            String.Format(rm.GetString("FMT_BaselineVerticalGlazingMetalFramingCurtainWallStorefront"),
                                                          Surface.SurfaceTypeToString(npoSF.SurfaceType))
                                        baselineWinMetalCurtainWallStoreFront(npoSF.SurfaceType).colour =
                                            RGB(0, 0, 255)
                                        baselineWinMetalCurtainWallStoreFront(npoSF.SurfaceType).BEType =
                                            Tbd.BuildingElementType.betVerticalGlazing
                                    End If
                                    buildTbdBE = baselineWinMetalCurtainWallStoreFront(npoSF.SurfaceType)


                                Case ComponentType.VerticalGlazing_MetalFraming_EntranceDoor
                                    If baselineWinMetalEntrance(npoSF.SurfaceType) Is Nothing Then
                                        baselineWinMetalEntrance(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                        baselineWinMetalEntrance(npoSF.SurfaceType).name =
                                            String.Format(rm.GetString("FMT_BaselineVerticalGlazingMetalFramingEntranceDoor"),
                                                          Surface.SurfaceTypeToString(npoSF.SurfaceType))
                                        baselineWinMetalEntrance(npoSF.SurfaceType).colour =
                                            RGB(0, 0, 255)
                                        baselineWinMetalEntrance(npoSF.SurfaceType).BEType =
                                            Tbd.BuildingElementType.betVerticalGlazing
                                    End If
                                    buildTbdBE = baselineWinMetalEntrance(npoSF.SurfaceType)


                                Case ComponentType.VerticalGlazing_MetalFraming_AllOther

                                    If baselineWinMetalOther(npoSF.SurfaceType) Is Nothing Then
                                        baselineWinMetalOther(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                        baselineWinMetalOther(npoSF.SurfaceType).name =
                                             String.Format(rm.GetString("FMT_BaselineVerticalGlazingMetalFramingAllOtherSurfaceType"),
                                                          Surface.SurfaceTypeToString(
                                                              npoSF.SurfaceType))
                                        baselineWinMetalOther(npoSF.SurfaceType).colour =
                                            RGB(0, 0, 255)
                                        baselineWinMetalOther(npoSF.SurfaceType).BEType =
                                            Tbd.BuildingElementType.betVerticalGlazing
                                    End If
                                    buildTbdBE = baselineWinMetalOther(npoSF.SurfaceType)


                                ' Under reg2013 and reg2010 each skylight kind keeps its own
                                ' element; for other years all skylight kinds share
                                ' baselineSkyAllTypes.
                                Case ComponentType.SkylightWithCurb_Glass

                                    Select Case WzdGeometryRegYear
                                        Case regYear.reg2013, regYear.reg2010
                                            If baselineSkyCurbGlass(npoSF.SurfaceType) Is Nothing Then
                                                baselineSkyCurbGlass(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                                baselineSkyCurbGlass(npoSF.SurfaceType).name =
                                                    String.Format(rm.GetString("FMT_BaselineSkylightWithCurbGlassSurfaceType"),
                                                              Surface.SurfaceTypeToString(
                                                                  npoSF.SurfaceType))
                                                baselineSkyCurbGlass(npoSF.SurfaceType).colour =
                                                    RGB(0, 0, 150)
                                                baselineSkyCurbGlass(npoSF.SurfaceType).BEType =
                                                    Tbd.BuildingElementType.betSkylightWithCurbMisc
                                            End If
                                            buildTbdBE = baselineSkyCurbGlass(npoSF.SurfaceType)

                                        Case Else
                                            If baselineSkyAllTypes(npoSF.SurfaceType) Is Nothing Then
                                                baselineSkyAllTypes(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                                baselineSkyAllTypes(npoSF.SurfaceType).name =
                                                    String.Format(rm.GetString("FMT_BaselineSkylightAllSurfaceType"),
                                                              Surface.SurfaceTypeToString(
                                                                  npoSF.SurfaceType))
                                                baselineSkyAllTypes(npoSF.SurfaceType).colour =
                                                    RGB(0, 0, 150)
                                                baselineSkyAllTypes(npoSF.SurfaceType).BEType =
                                                    Tbd.BuildingElementType.betSkylightWithCurbMisc
                                            End If
                                            buildTbdBE = baselineSkyAllTypes(npoSF.SurfaceType)

                                    End Select

                                Case ComponentType.SkylightWithCurb_Plastic
                                    Select Case WzdGeometryRegYear
                                        Case regYear.reg2013, regYear.reg2010
                                            If baselineSkyCurbPlastic(npoSF.SurfaceType) Is Nothing Then
                                                baselineSkyCurbPlastic(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                                baselineSkyCurbPlastic(npoSF.SurfaceType).name =
                                                    String.Format(rm.GetString("FMT_BaselineSkylightWithCurbPlasticSurfaceType"),
                                                                  Surface.SurfaceTypeToString(
                                                                      npoSF.SurfaceType))
                                                baselineSkyCurbPlastic(npoSF.SurfaceType).colour =
                                                    RGB(0, 0, 150)
                                                baselineSkyCurbPlastic(npoSF.SurfaceType).BEType =
                                                        Tbd.BuildingElementType.betSkylightWithCurbMisc
                                            End If
                                            buildTbdBE = baselineSkyCurbPlastic(npoSF.SurfaceType)

                                        Case Else
                                            If baselineSkyAllTypes(npoSF.SurfaceType) Is Nothing Then
                                                baselineSkyAllTypes(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                                baselineSkyAllTypes(npoSF.SurfaceType).name =
                                                    String.Format(rm.GetString("FMT_BaselineSkylightAllSurfaceType"),
                                                                  Surface.SurfaceTypeToString(
                                                                      npoSF.SurfaceType))
                                                baselineSkyAllTypes(npoSF.SurfaceType).colour =
                                                        RGB(0, 0, 150)
                                                baselineSkyAllTypes(npoSF.SurfaceType).BEType =
                                                    Tbd.BuildingElementType.betSkylightWithCurbMisc
                                            End If
                                            buildTbdBE = baselineSkyAllTypes(npoSF.SurfaceType)
                                    End Select

                                Case ComponentType.SkylightWithoutCurb_All

                                    Select Case WzdGeometryRegYear
                                        Case regYear.reg2013, regYear.reg2010
                                            If baselineSkyNoCurbAll(npoSF.SurfaceType) Is Nothing Then
                                                baselineSkyNoCurbAll(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                                baselineSkyNoCurbAll(npoSF.SurfaceType).name =
                                                    String.Format(rm.GetString("FMT_BaselineSkylightWithoutCurbAllSurfaceType"),
                                                                  Surface.SurfaceTypeToString(
                                                                      npoSF.SurfaceType))
                                                baselineSkyNoCurbAll(npoSF.SurfaceType).colour =
                                                        RGB(0, 0, 150)
                                                baselineSkyNoCurbAll(npoSF.SurfaceType).BEType =
                                                    Tbd.BuildingElementType.betSkylightWithCurbMisc
                                            End If
                                            buildTbdBE = baselineSkyNoCurbAll(npoSF.SurfaceType)

                                        Case Else
                                            If baselineSkyAllTypes(npoSF.SurfaceType) Is Nothing Then
                                                baselineSkyAllTypes(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                                baselineSkyAllTypes(npoSF.SurfaceType).name =
                                                    String.Format(rm.GetString("FMT_BaselineSkylightAllSurfaceType"),
                                                                  Surface.SurfaceTypeToString(
                                                                      npoSF.SurfaceType))
                                                baselineSkyAllTypes(npoSF.SurfaceType).colour =
                                                        RGB(0, 0, 150)
                                                baselineSkyAllTypes(npoSF.SurfaceType).BEType =
                                                    Tbd.BuildingElementType.betSkylightWithCurbMisc
                                            End If
                                            buildTbdBE = baselineSkyAllTypes(npoSF.SurfaceType)
                                    End Select

                                ' With no component type, tilt decides. For example, a surface at
                                ' 180 of type stSurfaceLoss gets the ground floor element, and of
                                ' another type the floor. At 90 it gets the wall, and at 30 it
                                ' gets the roof only if it is stWall.
                                Case ComponentType.Unassigned


                                    If surf.inclination > 120 AndAlso surf.inclination <= 180 Then

                                        If surf.type = Tbd.SurfaceType.stSurfaceLoss Then
                                            ' Exposed Floor?
                                            If baselineGroundFloor(npoSF.SurfaceType) Is Nothing Then
                                                baselineGroundFloor(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                                baselineGroundFloor(npoSF.SurfaceType).name =
                                                    String.Format(rm.GetString("FMT_BaselineGroundFloorSurfaceType"),
                                                                  Surface.SurfaceTypeToString(
                                                                      npoSF.SurfaceType))
                                                baselineGroundFloor(npoSF.SurfaceType).colour =
                                                    RGB(64, 128, 128)
                                                baselineGroundFloor(npoSF.SurfaceType).BEType =
                                                    Tbd.BuildingElementType.betExposedFloor
                                            End If
                                            buildTbdBE = baselineGroundFloor(npoSF.SurfaceType)
                                        Else
                                            If baselineFloor(npoSF.SurfaceType) Is Nothing Then
                                                baselineFloor(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement
                                                baselineFloor(npoSF.SurfaceType).name =
                                                    String.Format(rm.GetString("FMT_BaselineFloorSurfaceType"),
                                                                  Surface.SurfaceTypeToString(
                                                                      npoSF.SurfaceType))
                                                baselineFloor(npoSF.SurfaceType).colour =
                                                    RGB(128, 255, 255)
                                                baselineFloor(npoSF.SurfaceType).BEType =
                                                    Tbd.BuildingElementType.betUnheatedSlab
                                            End If
                                            buildTbdBE = baselineFloor(npoSF.SurfaceType)
                                        End If

                                    ElseIf surf.inclination >= 60 AndAlso surf.inclination <= 120 Then

                                        ' treat as wall

                                        If baselineWall(npoSF.SurfaceType) Is Nothing Then
                                            baselineWall(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                            baselineWall(npoSF.SurfaceType).name =
                                                String.Format(rm.GetString("FMT_BaselineWallSurfaceType"),
                                                              Surface.SurfaceTypeToString(
                                                                  npoSF.SurfaceType))
                                            baselineWall(npoSF.SurfaceType).colour =
                                                RGB(255, 180, 0)
                                            baselineWall(npoSF.SurfaceType).BEType =
                                                Tbd.BuildingElementType.betWall
                                        End If
                                        buildTbdBE = baselineWall(npoSF.SurfaceType)
                                    Else

                                        ' treat as roof
                                        If surf.inclination < 60 AndAlso surf.inclination >= 0 AndAlso surf.type = Tbd.SurfaceType.stWall Then

                                            If baselineRoof(npoSF.SurfaceType) Is Nothing Then
                                                baselineRoof(npoSF.SurfaceType) = tbdBuilding.AddBuildingElement()
                                                baselineRoof(npoSF.SurfaceType).name =
                                                    String.Format(rm.GetString("FMT_BaselineRoofSurfaceType"),
                                                                  Surface.SurfaceTypeToString(
                                                                      npoSF.SurfaceType))
                                                'Purplish Red 
                                                baselineRoof(npoSF.SurfaceType).colour =
                                                    RGB(255, 128, 128)
                                                baselineRoof(npoSF.SurfaceType).BEType =
                                                    Tbd.BuildingElementType.betRoof
                                            End If
                                            buildTbdBE = baselineRoof(npoSF.SurfaceType)
                                        End If
                                    End If

                            End Select

                        ElseIf npoSF.SurfaceType = SurfaceType.Internal Then
                            ' internal surface.
                            Dim zSurfLink As Tbd.zoneSurface
                            Dim zoneLink As Tbd.zone
                            ' Internal surfaces are handled only for floor components.
                            ' Downward-facing ones take slot 0 for a nonresidential zone and slot
                            ' 1 otherwise. Upward-facing ones with a link surface take the slot
                            ' for the linked zone's category, and vertical ones keep their
                            ' element.
                            Select Case NpoBE.ComponentType
                                Case ComponentType.Floors_Mass, ComponentType.Floors_SteelJoist, ComponentType.Floors_WoodFramedAndOther


                                    If surf.inclination > 120 AndAlso surf.inclination <= 180 Then


                                        ' set building element based on zone type
                                        If npoSF.Zone.ZoneCategory = ZoneCategory.NonResidential Then

                                            ' Interior floors use fixed slots 0 and 1 by zone
                                            ' category, not the surface type, so SetConstructions
                                            ' can match them with the NR. and R. floor
                                            ' constructions.
                                            If baselineFloor(0) Is Nothing Then
                                                baselineFloor(0) = tbdBuilding.AddBuildingElement()
                                                baselineFloor(0).name =
                                                        String.Format(rm.GetString("FMT_BaselineFloorSurfaceType"),
                                                                     Surface.SurfaceTypeToString(
                                                                         npoSF.SurfaceType))
                                                'Pale Cyan  
                                                baselineFloor(0).colour =
                                                    RGB(128, 255, 255)
                                                baselineFloor(0).BEType =
                                                    Tbd.BuildingElementType.betInterior
                                            End If
                                            buildTbdBE = baselineFloor(0)
                                        Else
                                            If baselineFloor(1) Is Nothing Then
                                                baselineFloor(1) = tbdBuilding.AddBuildingElement()
                                                baselineFloor(1).name =
                                                    String.Format(rm.GetString("FMT_BaselineFloorSurfaceType"),
                                                                     Surface.SurfaceTypeToString(
                                                                         npoSF.SurfaceType))
                                                'Pale Cyan  
                                                baselineFloor(1).colour =
                                                    RGB(128, 255, 255)
                                                baselineFloor(1).BEType =
                                                    Tbd.BuildingElementType.betInterior
                                            End If
                                            buildTbdBE = baselineFloor(1)
                                        End If
                                    ElseIf surf.inclination >= 60 AndAlso surf.inclination <= 120 Then
                                        'Do nothing.  Already Nothing
                                    ElseIf surf.inclination < 60 AndAlso surf.inclination >= 0 AndAlso Not surf.linkSurface Is Nothing Then

                                        zSurfLink = surf.linkSurface
                                        If Not zSurfLink.zone Is Nothing Then
                                            zoneLink = zSurfLink.zone
                                            ' Finds the NPO surface on the far side through the
                                            ' linked zone's GUID and the link surface's GUID, then
                                            ' reads that surface's zone category.
                                            If Building.ZoneByGUID(zoneLink.GUID)(zSurfLink.GUID).Zone.ZoneCategory = ZoneCategory.NonResidential Then
                                                ' set building element based on zone type

                                                If baselineFloor(0) Is Nothing Then
                                                    baselineFloor(0) = tbdBuilding.AddBuildingElement()
                                                    baselineFloor(0).name =
                                                        String.Format(rm.GetString("FMT_BaselineFloorSurfaceType"),
                                                                     Surface.SurfaceTypeToString(
                                                                         npoSF.SurfaceType))
                                                    'Pale Cyan  
                                                    baselineFloor(0).colour =
                                                        RGB(128, 255, 255)
                                                    baselineFloor(0).BEType =
                                                        Tbd.BuildingElementType.betInterior
                                                End If
                                                buildTbdBE = baselineFloor(0)
                                            Else
                                                If baselineFloor(1) Is Nothing Then
                                                    baselineFloor(1) = tbdBuilding.AddBuildingElement()
                                                    baselineFloor(1).name =
                                                        String.Format(rm.GetString("FMT_BaselineFloorSurfaceType"),
                                                                     Surface.SurfaceTypeToString(
                                                                         npoSF.SurfaceType))
                                                    'Pale Cyan  
                                                    baselineFloor(1).colour =
                                                        RGB(128, 255, 255)
                                                    baselineFloor(1).BEType =
                                                        Tbd.BuildingElementType.betInterior
                                                End If
                                                buildTbdBE = baselineFloor(1)
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                    End If


                    ' The zone surface is always connected to the building element (connecting nodes)
                    If Not buildTbdBE Is Nothing Then
                        ' Setting the link surface as well keeps both sides of an internal
                        ' partition on the same element.
                        surf.buildingElement = buildTbdBE
                        If Not surf.linkSurface Is Nothing Then
                            surf.linkSurface.buildingElement = buildTbdBE
                        End If
                    Else
                        ' A surface that gets no baseline element stays on this element, so j
                        ' moves on to the next index.
                        j += 1
                    End If

                Loop
            End If
            i += 1
        Loop
    End Sub

    ''' <summary>
    ''' Returns internal area plus twice the remainder, which equals 2 × area − internalArea. For
    ''' example, area 10 with internal area 8 gives 8 + 2 × 2 = 12. When the two areas are equal,
    ''' the result is the area itself.
    ''' </summary>
    Public Function GetExternalArea(ByVal tbdSurf As Tbd.zoneSurface) As Double

        Dim Internal = tbdSurf.internalArea

        Dim NonInernal = tbdSurf.area - Internal

        Dim ExternalNew = NonInernal * 2

        Dim NewTotal As Double
        NewTotal = Internal + ExternalNew

        GetExternalArea = NewTotal
    End Function

    ''' <summary>
    ''' True when the element is the baseline element in the surface type's slot for one of the
    ''' glazing, skylight, roof, wall, floor, ground floor or door kinds. The below-grade wall and
    ''' the reg2016 band elements are not in this test.
    ''' </summary>
    Public Function baselineBEcheck(ByVal tbdBE As Tbd.buildingElement, ByVal npoSurf As Surface) As Boolean

        If (tbdBE Is baselineWinNonMetal(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineWinMetalCurtainWallStoreFront(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineWinMetalEntrance(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineWinMetalOther(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineSkyCurbGlass(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineSkyCurbPlastic(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineSkyNoCurbAll(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineSkyAllTypes(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineRoof(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineWall(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineFloor(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineGroundFloor(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineSwingDoor(npoSurf.SurfaceType)) OrElse _
            (tbdBE Is baselineNonswingDoor(npoSurf.SurfaceType)) Then

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Cuts a glazing zone surface to rFactor of its area and gives the remainder, splitSurfArea,
    ''' to a baseline wall (isWall) or roof. For example, area 10 with rFactor 0.8 keeps 8 and moves
    ''' 2. One branch handles a surface whose first room surface has a parent surface; the other
    ''' handles a surface without one.
    ''' </summary>
    Public Sub ReduceSurfArea(ByVal tbdSurf As Tbd.zoneSurface, ByVal rFactor As Double, isWall As Boolean, ByVal npoSurf As Surface, tbdBuilding As Tbd.Building)
        Dim tbdRoomSurface, tbdRoomSurface2 As Tbd.RoomSurface
        tbdRoomSurface = Nothing
        Dim tbdParentRoomSurface As Tbd.RoomSurface = Nothing
        Dim newBaseSurf As Tbd.zoneSurface = Nothing
        tbdRoomSurface2 = Nothing

        Dim surfArea As Single = tbdSurf.area * rFactor

        Dim splitSurfArea As Single = tbdSurf.area - surfArea

        Dim newFace As Tbd.Polygon
        Dim newPerimeter As Tbd.Perimeter
        Dim tbdFace As Tbd.Polygon
        Dim tbdPoint As Tbd.TasPoint

        Dim tbdBE As Tbd.buildingElement


        ' The surface must have at least one room surface, since index 0 is read here before any
        ' test.
        If (tbdSurf.GetRoomSurface(0).parentSurface IsNot Nothing) Then

            tbdParentRoomSurface = tbdSurf.GetRoomSurface(0).parentSurface

            If tbdParentRoomSurface IsNot Nothing Then
                newBaseSurf = tbdParentRoomSurface.zoneSurface

                Dim InternalArea As Single = tbdSurf.internalArea
                Dim su As Single = newBaseSurf.internalArea

                ' The glazing loses splitSurfArea and the parent zone surface gains it, so the sum
                ' of their areas is unchanged.
                tbdSurf.area = surfArea
                newBaseSurf.area = newBaseSurf.area + splitSurfArea

                Dim i, j As Integer
                i = 0

                Do While Not tbdSurf.GetRoomSurface(i) Is Nothing
                    tbdRoomSurface = tbdSurf.GetRoomSurface(i)
                    ' Room surfaces shrink in proportion to their share of the internal area read
                    ' before the change. For example, internal area 10 with room surfaces 6 and 4
                    ' and a split of 2 gives 4.8 and 3.2.
                    tbdRoomSurface.area = tbdRoomSurface.area - (splitSurfArea * (tbdRoomSurface.area / InternalArea))
                    i += 1
                Loop

                j = 0
                Do While Not newBaseSurf.GetRoomSurface(j) Is Nothing
                    tbdRoomSurface2 = newBaseSurf.GetRoomSurface(j)
                    ' The parent's room surfaces grow by the same rule, using the parent's
                    ' internal area read before its area changed.
                    tbdRoomSurface2.area = tbdRoomSurface2.area + (splitSurfArea * (tbdRoomSurface2.area / su))
                    j += 1
                Loop

                tbdBE = newBaseSurf.buildingElement

                ' If the parent is itself a baseline glazing or skylight element, a child surface
                ' of the split area is created on it and given the opaque baseline wall or roof,
                ' so the moved area does not count as glazing.
                If tbdBE Is baselineWinNonMetal(npoSurf.SurfaceType) OrElse tbdBE Is baselineWinMetalCurtainWallStoreFront(npoSurf.SurfaceType) OrElse tbdBE Is baselineWinMetalEntrance(npoSurf.SurfaceType) OrElse tbdBE Is baselineWinMetalOther(npoSurf.SurfaceType) OrElse tbdBE Is baselineSkyCurbGlass(npoSurf.SurfaceType) OrElse tbdBE Is baselineSkyCurbPlastic(npoSurf.SurfaceType) OrElse tbdBE Is baselineSkyNoCurbAll(npoSurf.SurfaceType) OrElse tbdBE Is baselineSkyAllTypes(npoSurf.SurfaceType) Then
                    Dim TbdSplit As Tbd.zoneSurface

                    TbdSplit = newBaseSurf.AddChildSurface(splitSurfArea)

                    If isWall Then
                        ' Elements created here get a name and colour but no BEType, unlike those
                        ' made in SetBuildingElements.
                        If baselineWall(npoSurf.SurfaceType) Is Nothing Then
                            baselineWall(npoSurf.SurfaceType) = tbdBuilding.AddBuildingElement()
                            baselineWall(npoSurf.SurfaceType).name =
                                String.Format(rm.GetString("FMT_BaselineWallSurfaceType"),
                                              Surface.SurfaceTypeToString(
                                                  npoSurf.SurfaceType))
                            baselineWall(npoSurf.SurfaceType).colour =
                                RGB(255, 180, 0)
                        End If

                        TbdSplit.buildingElement = baselineWall(npoSurf.SurfaceType)
                    Else

                        If baselineRoof(npoSurf.SurfaceType) Is Nothing Then
                            baselineRoof(npoSurf.SurfaceType) = tbdBuilding.AddBuildingElement()
                            baselineRoof(npoSurf.SurfaceType).name =
                                String.Format(rm.GetString("FMT_BaselineRoofSurfaceType"),
                                              Surface.SurfaceTypeToString(
                                                  npoSurf.SurfaceType))
                            'Purplish Red
                            baselineRoof(npoSurf.SurfaceType).colour =
                                RGB(255, 128, 128)
                        End If

                        TbdSplit.buildingElement = baselineRoof(npoSurf.SurfaceType)
                    End If
                End If
            End If

        Else ' case where surface is not hooked in.
            ' For a surface with no parent, a child zone surface of splitSurfArea is added to the
            ' glazing. For each room the glazing touches, a room surface is created whose face
            ' copies the glazing face's points, so the child has the same outline. tbdSurf's own
            ' area is not changed in this branch.
            Dim NewZoneSurface As Tbd.zoneSurface
            NewZoneSurface = tbdSurf.AddChildSurface(splitSurfArea)

            Dim i As Integer = 0

            Do While Not tbdSurf.GetRoomSurface(i) Is Nothing
                tbdRoomSurface = tbdSurf.GetRoomSurface(i)
                Dim NewRoomSurface As Tbd.RoomSurface
                NewRoomSurface = tbdRoomSurface.GetRoom().AddSurface()
                NewRoomSurface.zoneSurface = NewZoneSurface
                NewRoomSurface.area = splitSurfArea
                newPerimeter = NewRoomSurface.CreatePerimeter()
                newFace = newPerimeter.CreateFace()

                Dim j As Integer
                tbdRoomSurface = tbdSurf.GetRoomSurface(i)
                Dim tbdPerimeter As Tbd.Perimeter
                tbdPerimeter = tbdRoomSurface.GetPerimeter()
                If tbdPerimeter Is Nothing OrElse tbdPerimeter.GetFace Is Nothing Then
                    i += 1
                    Continue Do
                End If

                tbdFace = tbdPerimeter.GetFace()
                j = 0
                Do While Not tbdFace.GetPoint(j) Is Nothing
                    tbdPoint = tbdFace.GetPoint(j)
                    newFace.AddCoordinate(tbdPoint.x, tbdPoint.y, tbdPoint.z)
                    j += 1
                Loop
                i += 1
            Loop

            ' This branch uses the existing baseline wall or roof slot and does not create one.
            If isWall Then
                NewZoneSurface.buildingElement = baselineWall(npoSurf.SurfaceType)
            Else
                NewZoneSurface.buildingElement = baselineRoof(npoSurf.SurfaceType)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies baseline constructions from the building's TCD library into the TBD building and
    ''' assigns them to the baseline elements. It waits for the TCD file to be free and opens it
    ''' read-only. It then finds the 'Baseline' folder and, inside it, the table folder for the
    ''' project's climate zone and rule year, and matches every construction in that table's
    ''' subfolders by name to a baseline element slot.
    ''' </summary>
    Public Sub SetConstructions(ByVal tbdBuilding As Tbd.Building)

        Dim i, j, k, m As Integer
        Dim newTbdConstruction As Tbd.Construction
        Dim tcdDoc As New TCD.Document
        Dim tcdConstruction As TCD.Construction
        Dim foundit As Boolean
        Dim caj As Integer
        Dim myMat As TBD.material
        Dim tcdMat As TCD.material
        Dim rootFolder, constructionFolder, tmpFolder As TCD.ConstructionFolder
        Dim baselineFolder As TCD.ConstructionFolder
        Dim location As Integer

        caj = 0

        ' Polls every 2.5 s. After 10 polls, about 25 s, the user is asked whether to keep
        ' waiting: Yes restarts the count, while No returns with no constructions assigned and
        ' CreateBaselineGeometry carries on without them.
        Do While Project.IsFileOpen(Building.TCDPath)
            Threading.Thread.Sleep(2500) ' wait 2.5 seconds; try again

            caj += 1
            If caj = 10 Then
                If MsgBox(rm.GetString("STR_UnableToOpenTCDKeepWaiting"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    caj = 0 ' reset 
                Else
                    tcdDoc.close()
                    tcdDoc = Nothing
                    GC.Collect()
                    Exit Sub
                End If
            End If
        Loop

        ' If the library cannot be opened, it is released and a plain System.Exception is thrown.
        ' No method in this class catches it, so it passes out of CreateBPRM to its caller.
        If Not tcdDoc.openReadOnly(Building.TCDPath) Then
            tcdDoc.close()
            EDSL.Controls.FileAccess.ClearCOMObject(tcdDoc)
            tcdDoc = Nothing
            GC.Collect()
            Throw New System.Exception
        End If

        rootFolder = tcdDoc.constructionRoot

        ' TCD child folders are indexed from 1; only a root folder named exactly 'Baseline' is
        ' searched.
        i = 1
        Do While Not rootFolder.childFolders(i) Is Nothing
            tmpFolder = tcdDoc.constructionRoot.childFolders(i)
            If tmpFolder.name = "Baseline" Then
                Dim TBLStr As String
                Dim arrayStr(2) As String
                Dim RegCode As String
                TBLStr = ""
                RegCode = ""
                ' Rule years other than reg2016 use the 'Table 5.5' folders, and reg2016 uses
                ' 'Table G3.4'; zones 0A and 0B share zone 1's table. For example, reg2016 with
                ' CZ4A selects 'Table G3.4-4-Climate Zone 4' with prefix 'CZ4.'. An unlisted
                ' climate zone leaves both strings empty.
                If WzdGeometryRegYear <> regYear.reg2016 Then
                    Select Case Project.ClimateZone
                        Case ClimateZone.CZ1A, ClimateZone.CZ1B, ClimateZone.CZ0A, ClimateZone.CZ0B
                            TBLStr = "Table 5.5-0-Climate Zone 1"
                            RegCode = "CZ1."
                        Case ClimateZone.CZ2A, ClimateZone.CZ2B
                            TBLStr = "Table 5.5-2-Climate Zone 2"
                            RegCode = "CZ2."
                        Case ClimateZone.CZ3A, ClimateZone.CZ3B, ClimateZone.CZ3C
                            TBLStr = "Table 5.5-3-Climate Zone 3"
                            RegCode = "CZ3."
                        Case ClimateZone.CZ4A, ClimateZone.CZ4B, ClimateZone.CZ4C
                            TBLStr = "Table 5.5-4-Climate Zone 4"
                            RegCode = "CZ4."
                        Case ClimateZone.CZ5A, ClimateZone.CZ5B, ClimateZone.CZ5C
                            TBLStr = "Table 5.5-5-Climate Zone 5"
                            RegCode = "CZ5."
                        Case ClimateZone.CZ6A, ClimateZone.CZ6B
                            TBLStr = "Table 5.5-6-Climate Zone 6"
                            RegCode = "CZ6."
                        Case ClimateZone.CZ7A, ClimateZone.CZ7B
                            TBLStr = "Table 5.5-7-Climate Zone 7"
                            RegCode = "CZ7."
                        Case ClimateZone.CZ8
                            TBLStr = "Table 5.5-8-Climate Zone 8"
                            RegCode = "CZ8."
                    End Select
                Else
                    Select Case Project.ClimateZone
                        Case ClimateZone.CZ1A, ClimateZone.CZ1B, ClimateZone.CZ0A, ClimateZone.CZ0B
                            TBLStr = "Table G3.4-1-Climate Zone 0 and 1"
                            RegCode = "CZ01."
                        Case ClimateZone.CZ2A, ClimateZone.CZ2B
                            TBLStr = "Table G3.4-2-Climate Zone 2"
                            RegCode = "CZ2."
                        Case ClimateZone.CZ3A, ClimateZone.CZ3B
                            TBLStr = "Table G3.4-3-Climate Zone 3"
                            RegCode = "CZ3."
                        ' Under reg2016, zone 3C shares the zone 3 table folder but has its own
                        ' name prefix, so its constructions are told apart inside that folder.
                        Case ClimateZone.CZ3C
                            TBLStr = "Table G3.4-3-Climate Zone 3"
                            RegCode = "CZ3C."
                        Case ClimateZone.CZ4A, ClimateZone.CZ4B, ClimateZone.CZ4C
                            TBLStr = "Table G3.4-4-Climate Zone 4"
                            RegCode = "CZ4."
                        Case ClimateZone.CZ5A, ClimateZone.CZ5B, ClimateZone.CZ5C
                            TBLStr = "Table G3.4-5-Climate Zone 5"
                            RegCode = "CZ5."
                        Case ClimateZone.CZ6A, ClimateZone.CZ6B
                            TBLStr = "Table G3.4-6-Climate Zone 6"
                            RegCode = "CZ6."
                        Case ClimateZone.CZ7A, ClimateZone.CZ7B
                            TBLStr = "Table G3.4-7-Climate Zone 7"
                            RegCode = "CZ7."
                        Case ClimateZone.CZ8
                            TBLStr = "Table G3.4-8-Climate Zone 8"
                            RegCode = "CZ8."
                    End Select
                End If

                ' Index 0, 1 and 2 match the slot order of the baseline arrays. For example,
                ' 'CZ4.' gives 'CZ4.NR.', 'CZ4.R.' and 'CZ4.SH.'.
                arrayStr(0) = RegCode & "NR."
                arrayStr(1) = RegCode & "R."
                arrayStr(2) = RegCode & "SH."

                j = 1
                Do While Not tmpFolder.childFolders(j) Is Nothing
                    baselineFolder = tmpFolder.childFolders(j)
                    If baselineFolder.name = TBLStr Then
                        k = 1
                        Do While Not baselineFolder.childFolders(k) Is Nothing
                            constructionFolder = baselineFolder.childFolders(k)
                            m = 1
                            ' Constructions are read from every subfolder of the table folder,
                            ' each indexed from 1.
                            Do While Not constructionFolder.constructions(m) Is Nothing
                                tcdConstruction = constructionFolder.constructions(m)
                                newTbdConstruction = Nothing
                                foundit = False
                                location = 0

                                ' Each TCD construction tries the three prefixes in slot order.
                                ' Names are compared lower-cased, and a name matches a slot only
                                ' if that slot's element exists. For example, 'CZ4.NR.Wall,
                                ' Above-Grade.Steel Framed' goes to baselineWall(0). After a
                                ' match, location keeps the slot index, which the roof step below
                                ' uses.
                                Do
                                    If LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Floor.Steel Joist") AndAlso Not baselineFloor(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineFloor(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Opaque Doors.NonSwinging") AndAlso Not baselineNonswingDoor(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineNonswingDoor(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Opaque Doors.Swinging") AndAlso Not baselineSwingDoor(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineSwingDoor(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Roof.Insulation Entirely above Deck") AndAlso Not baselineRoof(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineRoof(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Slab-On-Grade Floors.Unheated") AndAlso Not baselineGroundFloor(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineGroundFloor(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Wall, Above-Grade.Steel Framed") AndAlso Not baselineWall(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWall(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Wall, Below Grade") AndAlso Not baselineBelowGradeWall(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineBelowGradeWall(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Skylight.0% - 3.0% of roof") AndAlso Not baselineSkyAllTypes(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineSkyAllTypes(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf bTwoPercent Then
                                        ' bTwoPercent here is the value the last area type left in
                                        ' CreateBaselineGeometry. It selects the 0–2.0% skylight
                                        ' names or the 2.1–5.0% and 2.1%+ ones. This ElseIf ends
                                        ' the chain, so the glazing names are tested in a separate
                                        ' If after it.
                                        If LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Skylight with Glass Curb.0% - 2.0% of roof") AndAlso Not baselineSkyCurbGlass(location) Is Nothing Then

                                            newTbdConstruction = tbdBuilding.AddConstruction()
                                            baselineSkyCurbGlass(location).AssignConstruction(newTbdConstruction)
                                            foundit = True
                                            Exit Do
                                        ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Skylight with Plastic Curb.0% - 2.0% of roof") AndAlso Not baselineSkyCurbPlastic(location) Is Nothing Then

                                            newTbdConstruction = tbdBuilding.AddConstruction()
                                            baselineSkyCurbPlastic(location).AssignConstruction(newTbdConstruction)
                                            foundit = True
                                            Exit Do
                                        ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Skylight without Curb.0% - 2.0% of roof") AndAlso Not baselineSkyNoCurbAll(location) Is Nothing Then

                                            newTbdConstruction = tbdBuilding.AddConstruction()
                                            baselineSkyNoCurbAll(location).AssignConstruction(newTbdConstruction)
                                            foundit = True
                                            Exit Do
                                        ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Skylight.0% - 2.0% of roof") AndAlso Not baselineSkyAllTypes0to2(location) Is Nothing Then


                                            newTbdConstruction = tbdBuilding.AddConstruction()
                                            baselineSkyAllTypes0to2(location).AssignConstruction(newTbdConstruction)
                                            foundit = True
                                            Exit Do
                                        End If
                                    Else
                                        If LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Skylight with Glass Curb.2.1% - 5.0% of roof") AndAlso Not baselineSkyCurbGlass(location) Is Nothing Then

                                            newTbdConstruction = tbdBuilding.AddConstruction()
                                            baselineSkyCurbGlass(location).AssignConstruction(newTbdConstruction)
                                            foundit = True
                                            Exit Do
                                        ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Skylight with Plastic Curb.2.1% - 5.0% of roof") AndAlso Not baselineSkyCurbPlastic(location) Is Nothing Then

                                            newTbdConstruction = tbdBuilding.AddConstruction()
                                            baselineSkyCurbPlastic(location).AssignConstruction(newTbdConstruction)
                                            foundit = True
                                            Exit Do
                                        ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Skylight without Curb.2.1% - 5.0% of roof") AndAlso Not baselineSkyNoCurbAll(location) Is Nothing Then

                                            newTbdConstruction = tbdBuilding.AddConstruction()
                                            baselineSkyNoCurbAll(location).AssignConstruction(newTbdConstruction)
                                            foundit = True
                                            Exit Do
                                        ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Skylight.2.1%+ of roof") AndAlso Not baselineSkyAllTypes2Plus(location) Is Nothing Then

                                            newTbdConstruction = tbdBuilding.AddConstruction()
                                            baselineSkyAllTypes2Plus(location).AssignConstruction(newTbdConstruction)
                                            foundit = True
                                            Exit Do
                                        End If
                                    End If
                                    ' Two name forms lead to each framed glazing element; for
                                    ' example, 'Metal framing (all other)' and 'Metal framing,
                                    ' operable' both go to baselineWinMetalOther, so a table using
                                    ' either naming is matched.
                                    If LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Vertical Glazing.Metal framing (all other)") AndAlso Not baselineWinMetalOther(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWinMetalOther(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Vertical Glazing.Metal framing (curtainwall/storefront)") AndAlso Not baselineWinMetalCurtainWallStoreFront(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWinMetalCurtainWallStoreFront(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Vertical Glazing.Metal framing (entrance door)") AndAlso Not baselineWinMetalEntrance(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWinMetalEntrance(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Vertical Glazing.Nonmetal framing (all)") AndAlso Not baselineWinNonMetal(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWinNonMetal(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Vertical Glazing.Metal framing, operable") AndAlso Not baselineWinMetalOther(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWinMetalOther(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Vertical Glazing.Metal framing, fixed") AndAlso Not baselineWinMetalCurtainWallStoreFront(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWinMetalCurtainWallStoreFront(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Vertical Glazing.Metal framing, entrance door") AndAlso Not baselineWinMetalEntrance(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWinMetalEntrance(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Vertical Glazing.Nonmetal framing, all") AndAlso Not baselineWinNonMetal(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWinNonMetal(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Vertical Glazing.0% - 10.0% of wall") AndAlso Not baselineWin0to10(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWin0to10(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Vertical Glazing.10.1% - 20.0% of wall") AndAlso Not baselineWin10to20(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWin10to20(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Vertical Glazing.20.1% - 30.0% of wall") AndAlso Not baselineWin20to30(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWin20to30(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    ElseIf LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Vertical Glazing.30.1% - 40.0% of wall") AndAlso Not baselineWin30to40(location) Is Nothing Then

                                        newTbdConstruction = tbdBuilding.AddConstruction()
                                        baselineWin30to40(location).AssignConstruction(newTbdConstruction)
                                        foundit = True
                                        Exit Do
                                    End If
                                    ' A construction that matches nothing in slots 0 to 2 is
                                    ' ignored, and no TBD construction is added for it.
                                    location += 1
                                Loop While location <= 2
                                ' A new TBD construction exists only when a match was found, so
                                ' the copying below runs only for constructions that were
                                ' assigned.
                                If foundit Then
                                    Dim ind As Integer
                                    ' copy data from TCD construction to TBD construction except for materials
                                    If Not newTbdConstruction Is Nothing AndAlso Not tcdConstruction Is Nothing Then
                                        ' Properties are copied one by one from the TCD
                                        ' construction; the description is set to the TCD name.
                                        newTbdConstruction.name = tcdConstruction.name
                                        newTbdConstruction.description = tcdConstruction.name
                                        newTbdConstruction.type = tcdConstruction.type
                                        newTbdConstruction.conductance = tcdConstruction.conductance
                                        newTbdConstruction.externalBlind = tcdConstruction.externalBlind
                                        newTbdConstruction.externalEmissivity = tcdConstruction.externalEmissivity
                                        newTbdConstruction.externalSolarAbsorptanceExtSurf = tcdConstruction.externalSolarAbsorptanceExtSurf
                                        newTbdConstruction.externalSolarAbsorptanceIntSurf = tcdConstruction.externalSolarAbsorptanceIntSurf
                                        newTbdConstruction.internalBlind = tcdConstruction.internalBlind
                                        newTbdConstruction.internalEmissivity = tcdConstruction.internalEmissivity
                                        newTbdConstruction.internalSolarAbsorptanceExtSurf = tcdConstruction.internalSolarAbsorptanceExtSurf
                                        newTbdConstruction.internalSolarAbsorptanceIntSurf = tcdConstruction.internalSolarAbsorptanceIntSurf
                                        newTbdConstruction.lightTransmittance = tcdConstruction.lightTransmittance
                                        newTbdConstruction.solarTransmittance = tcdConstruction.solarTransmittance
                                        newTbdConstruction.timeConstant = tcdConstruction.timeConstant
                                        newTbdConstruction.additionalHeatTransfer = tcdConstruction.additionalHeatTransfer
                                        newTbdConstruction.FFactor = tcdConstruction.FFactor

                                        ' Materials are read from index 1 until Nothing. Each gets
                                        ' a new TBD material with the TCD properties, and its
                                        ' width is set at the same index.
                                        ind = 1

                                        ' copy materials from TCD construction to TBD construction
                                        Do While Not tcdConstruction.materials(ind) Is Nothing
                                            myMat = newTbdConstruction.AddMaterial()
                                            tcdMat = tcdConstruction.materials(ind)
                                            myMat.name = tcdMat.name
                                            myMat.description = tcdMat.description
                                            myMat.type = tcdMat.type
                                            myMat.width = tcdMat.width
                                            myMat.conductivity = tcdMat.conductivity
                                            myMat.convectionCoefficient = tcdMat.convectionCoefficient
                                            myMat.density = tcdMat.density
                                            myMat.externalEmissivity = tcdMat.externalEmissivity
                                            myMat.externalLightReflectance = tcdMat.externalLightReflectance
                                            myMat.externalSolarReflectance = tcdMat.externalSolarReflectance
                                            myMat.internalEmissivity = tcdMat.internalEmissivity
                                            myMat.internalLightReflectance = tcdMat.internalLightReflectance
                                            myMat.internalSolarReflectance = tcdMat.internalSolarReflectance
                                            myMat.isBlind = CType(tcdMat.isBlind, Integer)
                                            myMat.lightTransmittance = tcdMat.lightTransmittance
                                            myMat.solarTransmittance = tcdMat.solarTransmittance
                                            myMat.specificHeat = tcdMat.specificHeat
                                            myMat.vapourDiffusionFactor = tcdMat.vapourDiffusionFactor

                                            ' copy materials thickness from TCD construction to TBD construction
                                            newTbdConstruction.materialWidth(ind) =
                                                tcdConstruction.materialWidth(ind)
                                            ind += 1
                                        Loop
                                    End If

                                    ' set the external solar reflectance of the last material of the baseline roof construction
                                    If LCase(tcdConstruction.name) = LCase(arrayStr(location) & "Roof.Insulation Entirely above Deck") Then
                                        ' Uses the prefix of the matched slot, held in location.
                                        ' The last material, the one with the highest index, gets
                                        ' external solar reflectance 0.3; for example, with three
                                        ' materials, material 3 is changed.
                                        Dim tester As Integer

                                        ind = 1
                                        Do While Not newTbdConstruction.materials(ind) Is Nothing
                                            tester = ind
                                            ind += 1
                                        Loop

                                        newTbdConstruction.materials(tester).externalSolarReflectance = 0.3
                                    End If
                                End If
                                m += 1
                            Loop
                            k += 1
                        Loop
                    End If
                    j += 1
                Loop
            End If
            i += 1
        Loop

        ' The TCD document is released once all table constructions have been tried.
        EDSL.Controls.FileAccess.ClearCOMObject(tcdDoc)
        tcdDoc = Nothing

    End Sub

    ''' <summary>
    ''' Clears the proposed accumulators, then lets CalcWeightedUValue refill them from the NPO
    ''' elements.
    ''' </summary>
    Public Sub CalcProposedUValue _
        (ByVal tbdBuilding As Tbd.Building)

        proposedUValCol.Clear()

        CalcWeightedUValue(tbdBuilding)

    End Sub

    ''' <summary>
    ''' Builds area-weighted baseline U-values from the baseline elements of the current document.
    ''' Slots 0 and 1 feed the accumulator for their component, and slot 2 feeds the semiheated
    ''' envelope accumulator. The window bands and the 0–2% and 2%+ skylight elements are not
    ''' included.
    ''' </summary>
    Public Sub CalcBaselineUValue()

        baselineUValCol.Clear()

        Dim i As Integer
        Dim UVobj = New WeightedUValueObj("", WeightedUValueObjType.Roof)
        Dim UvWOb = New WeightedUValueObj("", WeightedUValueObjType.WallsAboveGrade)
        Dim UvWBob = New WeightedUValueObj("", WeightedUValueObjType.WallsBelowGrade)
        Dim UVobjB = New WeightedUValueObj("", WeightedUValueObjType.SemiHeatedExteriorEnvelope)
        Dim UvOb = New WeightedUValueObj("", WeightedUValueObjType.Floors)
        Dim UVobSlab = New WeightedUValueObj("", WeightedUValueObjType.SlabOnGradeFloors)
        Dim UvoD = New WeightedUValueObj("", WeightedUValueObjType.OpaqueDoors)
        Dim UVoG = New WeightedUValueObj("", WeightedUValueObjType.VerticalGlazing)
        Dim UVobSky = New WeightedUValueObj("", WeightedUValueObjType.Skylight)

        ' Added in the same order as in CalcWeightedUValue, so the two collections line up by
        ' index.
        baselineUValCol.Add(UVobj)
        baselineUValCol.Add(UvWOb)
        baselineUValCol.Add(UvWBob)
        baselineUValCol.Add(UVobjB)
        baselineUValCol.Add(UvOb)
        baselineUValCol.Add(UVobSlab)
        baselineUValCol.Add(UvoD)
        baselineUValCol.Add(UVoG)
        baselineUValCol.Add(UVobSky)

        ' Roof, Walls above grade, Walls below grade, Floors, Ground Floors (Slab-on-grade), Opaque doors, Vertical Glazing, Skylights

        i = 0
        ' The last argument selects the getUValue entry for basic constructions: 2 for roofs, 5
        ' for floors, 3 for slab-on-grade and 1 otherwise. Swing and non-swing doors share one
        ' accumulator, as do the four glazing kinds and the four skylight kinds.
        Do
            If Not baselineRoof(i) Is Nothing Then
                ProposedWeighting(baselineRoof(i), UVobj, 2)
            End If

            If Not baselineWall(i) Is Nothing Then
                ProposedWeighting(baselineWall(i), UvWOb, 1)
            End If

            If Not baselineBelowGradeWall(i) Is Nothing Then
                ProposedWeighting(baselineBelowGradeWall(i), UvWBob, 1)
            End If

            If Not baselineFloor(i) Is Nothing Then
                ProposedWeighting(baselineFloor(i), UvOb, 5)
            End If

            If Not baselineGroundFloor(i) Is Nothing Then
                ProposedWeighting(baselineGroundFloor(i), UVobSlab, 3)
            End If

            If Not baselineSwingDoor(i) Is Nothing Then
                ProposedWeighting(baselineSwingDoor(i), UvoD, 1)
            End If

            If Not baselineNonswingDoor(i) Is Nothing Then
                ProposedWeighting(baselineNonswingDoor(i), UvoD, 1)
            End If

            If Not baselineWinNonMetal(i) Is Nothing Then
                ProposedWeighting(baselineWinNonMetal(i), UVoG, 1)
            End If

            If Not baselineWinMetalCurtainWallStoreFront(i) Is Nothing Then
                ProposedWeighting(baselineWinMetalCurtainWallStoreFront(i), UVoG, 1)
            End If

            If Not baselineWinMetalEntrance(i) Is Nothing Then
                ProposedWeighting(baselineWinMetalEntrance(i), UVoG, 1)
            End If

            If Not baselineWinMetalOther(i) Is Nothing Then
                ProposedWeighting(baselineWinMetalOther(i), UVoG, 1)
            End If

            If Not baselineSkyCurbGlass(i) Is Nothing Then
                ProposedWeighting(baselineSkyCurbGlass(i), UVobSky, 1)
            End If

            If Not baselineSkyCurbPlastic(i) Is Nothing Then
                ProposedWeighting(baselineSkyCurbPlastic(i), UVobSky, 1)
            End If

            If Not baselineSkyNoCurbAll(i) Is Nothing Then
                ProposedWeighting(baselineSkyNoCurbAll(i), UVobSky, 1)
            End If

            If Not baselineSkyAllTypes(i) Is Nothing Then
                ProposedWeighting(baselineSkyAllTypes(i), UVobSky, 1)
            End If

            i += 1
        Loop Until i = 2


        ' semiheated
        i = 2

        ' The semiheated slot uses the same flow directions but pours every kind into the single
        ' semiheated envelope accumulator.
        If Not baselineRoof(i) Is Nothing Then
            ProposedWeighting(baselineRoof(i), UVobjB, 2)
        End If

        If Not baselineWall(i) Is Nothing Then
            ProposedWeighting(baselineWall(i), UVobjB, 1)
        End If

        If Not baselineBelowGradeWall(i) Is Nothing Then
            ProposedWeighting(baselineBelowGradeWall(i), UVobjB, 1)
        End If

        If Not baselineFloor(i) Is Nothing Then
            ProposedWeighting(baselineFloor(i), UVobjB, 5)
        End If

        If Not baselineGroundFloor(i) Is Nothing Then
            ProposedWeighting(baselineGroundFloor(i), UVobjB, 3)
        End If

        If Not baselineSwingDoor(i) Is Nothing Then
            ProposedWeighting(baselineSwingDoor(i), UVobjB, 1)
        End If

        If Not baselineNonswingDoor(i) Is Nothing Then
            ProposedWeighting(baselineNonswingDoor(i), UVobjB, 1)
        End If

        If Not baselineWinNonMetal(i) Is Nothing Then
            ProposedWeighting(baselineWinNonMetal(i), UVobjB, 1)
        End If

        If Not baselineWinMetalCurtainWallStoreFront(i) Is Nothing Then
            ProposedWeighting(baselineWinMetalCurtainWallStoreFront(i), UVobjB, 1)
        End If


        If Not baselineWinMetalEntrance(i) Is Nothing Then
            ProposedWeighting(baselineWinMetalEntrance(i), UVobjB, 1)
        End If

        If Not baselineWinMetalOther(i) Is Nothing Then
            ProposedWeighting(baselineWinMetalOther(i), UVobjB, 1)
        End If

        If Not baselineSkyCurbGlass(i) Is Nothing Then
            ProposedWeighting(baselineSkyCurbGlass(i), UVobjB, 1)
        End If

        If Not baselineSkyCurbPlastic(i) Is Nothing Then
            ProposedWeighting(baselineSkyCurbPlastic(i), UVobjB, 1)
        End If


        If Not baselineSkyNoCurbAll(i) Is Nothing Then
            ProposedWeighting(baselineSkyNoCurbAll(i), UVobjB, 1)
        End If

        If Not baselineSkyAllTypes(i) Is Nothing Then
            ProposedWeighting(baselineSkyAllTypes(i), UVobjB, 1)
        End If

    End Sub

    ''' <summary>
    ''' Adds one element to an accumulator. It reads the construction's U-value array, taking entry
    ''' flowDir for basic constructions and entry 7 otherwise, weights it by the element's total
    ''' zone-surface area, updates the maximum and minimum, and recomputes the mean. For example,
    ''' 0.5 over 100 followed by 0.3 over 300 gives (50 + 90) / 400 = 0.35.
    ''' </summary>
    Public Sub ProposedWeighting _
        (ByVal tbdBE As tbd.buildingElement,
         ByVal primaryObj As WeightedUValueObj, ByVal flowDir As Integer)

        Dim tbdConstruction As Tbd.Construction
        Dim UValue As Object
        Dim baselineUvalue As Single = 0
        Dim AreaM As Single = 0


        ' Any exception is caught and ignored, so an element whose construction or U-values cannot
        ' be read adds nothing further.
        Try
            If Not tbdBE.GetConstruction Is Nothing Then
                tbdConstruction = tbdBE.GetConstruction()
                UValue = tbdConstruction.getUValue()

                If tbdConstruction.type = TBD.ConstructionTypes.ctBasic Then
                    baselineUvalue = UValue(flowDir)
                Else
                    baselineUvalue = UValue(7)
                End If

                AreaM = CalcBESurfaceArea(tbdBE)

                If primaryObj.MaxUValue < baselineUvalue Then
                    primaryObj.MaxUValue = baselineUvalue
                    primaryObj.MaxSurfName = tbdBE.name
                End If

                ' A MinUValue of 0 is read as unset, so the first element seen sets the minimum.
                If primaryObj.MinUValue > baselineUvalue OrElse primaryObj.MinUValue = 0 Then
                    primaryObj.MinUValue = baselineUvalue
                    primaryObj.MinSurfName = tbdBE.name
                End If

                ' Running totals keep the mean exact as elements are added: total of U × area
                ' divided by total area.
                primaryObj.TotalArea = primaryObj.TotalArea + AreaM
                primaryObj.TotalWeightedUValue = primaryObj.TotalWeightedUValue + baselineUvalue * AreaM
                primaryObj.WeightedUValue = primaryObj.TotalWeightedUValue / primaryObj.TotalArea

            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Stores on each NPO element the U-value of its TBD construction, choosing the getUValue entry
    ''' by component type: 1 for walls, doors, glazing and unassigned, 2 for roofs and skylights, 3
    ''' for slab-on-grade and 5 for floors.
    ''' </summary>
    Public Sub UpdateBEUValues(ByVal tbdBuilding As Tbd.Building)

        ' calculate u-value for each building element and assign it to the .UValue property of
        ' all proposed model surfaces

        ' for non-basic constructions, use 7 (initial - final)

        Dim colBE As System.Collections.ObjectModel.Collection(Of Tbd.buildingElement) = New System.Collections.ObjectModel.Collection(Of TBD.buildingElement)
        Dim i As Integer
        Dim npoBE As npoData.BuildingElement

        i = 0
        ' TBD elements are gathered first, so CalcUValueBE searches one list instead of walking
        ' the document for each NPO element.
        Do Until tbdBuilding.GetBuildingElement(i) Is Nothing
            colBE.Add(tbdBuilding.GetBuildingElement(i))
            i += 1
        Loop

        For Each npoBE In Building.BuildingElements

            Select Case npoBE.ComponentType
                Case ComponentType.WallsAboveGrade_Mass, ComponentType.WallsAboveGrade_MetalBuilding, ComponentType.WallsAboveGrade_SteelFramed, ComponentType.WallsAboveGrade_WoodFramedAndOther
                    'Above Grade Wall
                    CalcUValueBE(colBE, 1, npoBE)


                Case ComponentType.WallsBelowGrade_BelowGradeWall
                    'Below Grade Wall
                    CalcUValueBE(colBE, 1, npoBE)

                Case ComponentType.Roofs_InsulationEntirelyAboveDeck, ComponentType.Roofs_MetalBuilding, ComponentType.Roofs_AtticAndOther
                    ' BE type "CONSTRUCTION - Roof"
                    CalcUValueBE(colBE, 2, npoBE)

                Case ComponentType.SkylightWithCurb_Glass, ComponentType.SkylightWithCurb_Plastic, ComponentType.SkylightWithoutCurb_All
                    ' BE type SKYLIGHT
                    CalcUValueBE(colBE, 2, npoBE)

                Case ComponentType.SlabOnGradeFloors_Unheated, ComponentType.SlabOnGradeFloors_Heated
                    ' BE type "EXPOSED FLOOR"
                    CalcUValueBE(colBE, 3, npoBE)
                Case ComponentType.Floors_Mass, ComponentType.Floors_SteelJoist, ComponentType.Floors_WoodFramedAndOther
                    ' BE type "UNHEATED SLAB"
                    CalcUValueBE(colBE, 5, npoBE)


                Case ComponentType.Unassigned
                    ' Unassigned elements named with the null label are skipped and keep their
                    ' previous UValue.
                    If Not npoBE.Name = rm.GetString("LBL_Null") Then
                        CalcUValueBE(colBE, 1, npoBE)
                    End If

                Case ComponentType.OpaqueDoors_Swinging, ComponentType.OpaqueDoors_NonSwinging

                    CalcUValueBE(colBE, 1, npoBE)

                Case ComponentType.VerticalGlazing_NonMetalFraming_All, ComponentType.VerticalGlazing_MetalFraming_CurtainWall_StoreFront, ComponentType.VerticalGlazing_MetalFraming_EntranceDoor, ComponentType.VerticalGlazing_MetalFraming_AllOther

                    CalcUValueBE(colBE, 1, npoBE)

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Finds the TBD element with myBE's GUID by linear search and sets myBE.UValue from its
    ''' construction. The found element is removed from colBE, so each TBD element is matched at
    ''' most once and later searches are shorter. With no match, or no construction, UValue is left
    ''' as it was.
    ''' </summary>
    Private Sub CalcUValueBE(colBE As Collection(Of Tbd.buildingElement), flowDir As Integer, myBE As BuildingElement)

        Dim tbdBE As tbd.buildingElement = Nothing
        Dim tbdConstruction As tbd.Construction
        Dim Uvals As Object

        For Each bE As Tbd.buildingElement In colBE
            If (myBE.GUID = bE.GUID) Then
                tbdBE = bE
                Exit For
            End If
        Next

        If Not tbdBE Is Nothing Then
            ' A failing GetConstruction is treated the same as a missing construction.
            Try
                tbdConstruction = tbdBE.GetConstruction()
            Catch ex As Exception
                tbdConstruction = Nothing
            End Try


            If Not tbdConstruction Is Nothing Then
                Uvals = tbdConstruction.getUValue()
                If tbdConstruction.type = tbd.ConstructionTypes.ctBasic Then
                    myBE.UValue = Uvals(flowDir)
                Else
                    myBE.UValue = Uvals(7)
                End If
            End If
        End If

        If Not tbdBE Is Nothing Then
            colBE.Remove(tbdBE)
        End If

    End Sub

    ''' <summary>
    ''' Builds proposed area-weighted U-values from the NPO elements and their surfaces, after
    ''' UpdateBEUValues has set each element's UValue. Glazing and skylight elements named with the
    ''' pane label are counted together with the element of the same stem and the frame label.
    ''' Frame-labelled elements are counted only through their pane, and unlabelled ones are counted
    ''' directly. Component types not listed, Unassigned included, go to the roof accumulator.
    ''' </summary>
    Public Sub CalcWeightedUValue _
        (ByVal tbdBuilding As Tbd.Building)

        ' calculates proposed model building u-values by Component Type

        UpdateBEUValues(tbdBuilding)

        Dim roofObj = New WeightedUValueObj("", WeightedUValueObjType.Roof)
        Dim wallAboveObj = New WeightedUValueObj("", WeightedUValueObjType.WallsAboveGrade)
        Dim wallBelowObj = New WeightedUValueObj("", WeightedUValueObjType.WallsBelowGrade)
        Dim semiheatedObj = New WeightedUValueObj("", WeightedUValueObjType.SemiHeatedExteriorEnvelope)
        Dim floorObj = New WeightedUValueObj("", WeightedUValueObjType.Floors)
        Dim slabObj = New WeightedUValueObj("", WeightedUValueObjType.SlabOnGradeFloors)
        Dim doorObj = New WeightedUValueObj("", WeightedUValueObjType.OpaqueDoors)
        Dim glazingObj = New WeightedUValueObj("", WeightedUValueObjType.VerticalGlazing)
        Dim skylightObj = New WeightedUValueObj("", WeightedUValueObjType.Skylight)

        proposedUValCol.Add(roofObj)
        proposedUValCol.Add(wallAboveObj)
        proposedUValCol.Add(wallBelowObj)
        proposedUValCol.Add(semiheatedObj)
        proposedUValCol.Add(floorObj)
        proposedUValCol.Add(slabObj)
        proposedUValCol.Add(doorObj)
        proposedUValCol.Add(glazingObj)
        proposedUValCol.Add(skylightObj)


        ' Calculate the U-Values per BE Type and put them in an object.  From there,
        'the objects will show the areas which will be called by stuctures

        Dim NC As Short
        Dim ND As Short

        ' Label lengths are used to take the suffix of each element name and to strip it off.
        NC = Len(rm.GetString("LBL_Pane"))
        ND = Len(rm.GetString("LBL_Frame"))

        For Each npoBE In Building.BuildingElements

            Dim suffixWinFrame As String

            Select Case npoBE.ComponentType
                Case ComponentType.Roofs_InsulationEntirelyAboveDeck, ComponentType.Roofs_MetalBuilding, ComponentType.Roofs_AtticAndOther
                    'BE type "CONSTRUCTION - ROOF"
                    SurfaceCheckWeighting(npoBE, roofObj, semiheatedObj)


                Case ComponentType.WallsAboveGrade_Mass, ComponentType.WallsAboveGrade_MetalBuilding, ComponentType.WallsAboveGrade_SteelFramed, ComponentType.WallsAboveGrade_WoodFramedAndOther
                    SurfaceCheckWeighting(npoBE, wallAboveObj, semiheatedObj)


                Case ComponentType.WallsBelowGrade_BelowGradeWall
                    SurfaceCheckWeighting(npoBE, wallBelowObj, semiheatedObj)


                Case ComponentType.Floors_Mass, ComponentType.Floors_SteelJoist, ComponentType.Floors_WoodFramedAndOther
                    'BE type "UNHEATED SLAB"
                    SurfaceCheckWeighting(npoBE, floorObj, semiheatedObj)

                Case ComponentType.SlabOnGradeFloors_Unheated, ComponentType.SlabOnGradeFloors_Heated

                    'BE type "GROUND FLOOR"
                    SurfaceCheckWeighting(npoBE, slabObj, semiheatedObj)

                Case ComponentType.OpaqueDoors_Swinging, ComponentType.OpaqueDoors_NonSwinging

                    SurfaceCheckWeighting(npoBE, doorObj, semiheatedObj)

                Case ComponentType.VerticalGlazing_NonMetalFraming_All, ComponentType.VerticalGlazing_MetalFraming_CurtainWall_StoreFront, ComponentType.VerticalGlazing_MetalFraming_EntranceDoor, ComponentType.VerticalGlazing_MetalFraming_AllOther

                    If Not npoBE.Name = rm.GetString("LBL_Null") Then
                        ' For a name ending in the pane label but not the frame label, the stem is
                        ' the name without the pane label. For example, 'W1' plus the pane label
                        ' has stem 'W1', so 'W1' plus the frame label is counted first and then
                        ' the pane itself.
                        If Not Right(npoBE.Name, ND) = rm.GetString("LBL_Frame") AndAlso Right(npoBE.Name, NC) = rm.GetString("LBL_Pane") Then

                            suffixWinFrame = Left(npoBE.Name, npoBE.Name.Length - NC)

                            ' For Each BE that has the suffixWinFrame
                            For Each npoBE2 In Building.BuildingElements
                                If npoBE2.Name = suffixWinFrame & rm.GetString("LBL_Frame") Then
                                    SurfaceCheckWeighting(npoBE2, glazingObj, semiheatedObj)
                                End If
                            Next

                            SurfaceCheckWeighting(npoBE, glazingObj, semiheatedObj)
                        End If

                    End If


                    If Not npoBE.Name = rm.GetString("LBL_Null") Then
                        ' Names with neither label are counted directly; names ending in the frame
                        ' label fail both tests and are counted only through their pane.
                        If Not Right(npoBE.Name, ND) = rm.GetString("LBL_Frame") AndAlso Not Right(npoBE.Name, NC) = rm.GetString("LBL_Pane") Then

                            SurfaceCheckWeighting(npoBE, glazingObj, semiheatedObj)
                        End If
                    End If

                Case ComponentType.SkylightWithCurb_Glass, ComponentType.SkylightWithCurb_Plastic, ComponentType.SkylightWithoutCurb_All


                    If Not npoBE.Name = rm.GetString("LBL_Null") Then
                        If Not Right(npoBE.Name, ND) = rm.GetString("LBL_Frame") AndAlso Right(npoBE.Name, NC) = rm.GetString("LBL_Pane") Then

                            Dim SFh As String = Left(npoBE.Name, Len(npoBE.Name) - NC)
                            For Each npoBE3 In Building.BuildingElements
                                If npoBE3.Name = SFh & rm.GetString("LBL_Frame") Then
                                    SurfaceCheckWeighting(npoBE3, skylightObj, semiheatedObj)
                                End If
                            Next

                            SurfaceCheckWeighting(npoBE, skylightObj, semiheatedObj)
                        End If
                    End If

                    If Not npoBE.Name = rm.GetString("LBL_Null") Then
                        If Not Right(npoBE.Name, ND) = rm.GetString("LBL_Frame") AndAlso Not Right(npoBE.Name, NC) = rm.GetString("LBL_Pane") Then
                            SurfaceCheckWeighting(npoBE, skylightObj, semiheatedObj)
                        End If
                    End If

                ' Unassigned and any other unlisted component types are weighed into the roof
                ' accumulator.
                Case Else 'FOR Unassigned
                    SurfaceCheckWeighting(npoBE, roofObj, semiheatedObj)
            End Select
        Next

    End Sub

    Public Sub SurfaceCheckWeighting(myBE As BuildingElement, primaryObj As WeightedUValueObj, semiheatedObj As WeightedUValueObj)
        ' checks surface type, and calculates a weighted u-value for the surface based on whether
        ' the surface type is exterior or semiheated.
        For Each npoSurf In myBE.Surfaces

            ' Exterior residential and nonresidential surfaces go to primaryObj, and semi-exterior
            ' ones to semiheatedObj; internal and unassigned surfaces are not counted. An element
            ' with surfaces of both kinds is split between the two accumulators.
            If npoSurf.SurfaceType = SurfaceType.ExteriorRes OrElse npoSurf.SurfaceType = SurfaceType.ExteriorNonRes Then
                If primaryObj.MaxUValue < myBE.UValue Then
                    primaryObj.MaxUValue = myBE.UValue
                    primaryObj.MaxSurfName = myBE.Name
                End If
                If primaryObj.MinUValue > myBE.UValue OrElse primaryObj.MinUValue = 0 Then
                    primaryObj.MinUValue = myBE.UValue
                    primaryObj.MinSurfName = myBE.Name
                End If

                ' Weighted by each NPO surface's own area with the element's single UValue. For
                ' example, two surfaces of 20 and 30 at U 0.4 add 50 to TotalArea and 20 to
                ' TotalWeightedUValue.
                primaryObj.TotalArea = primaryObj.TotalArea + npoSurf.area

                primaryObj.TotalWeightedUValue = primaryObj.TotalWeightedUValue + myBE.UValue * npoSurf.area
                primaryObj.WeightedUValue = primaryObj.TotalWeightedUValue / primaryObj.TotalArea
            ElseIf npoSurf.SurfaceType = SurfaceType.SemiExterior Then
                If semiheatedObj.MaxUValue < myBE.UValue Then
                    semiheatedObj.MaxUValue = myBE.UValue
                    semiheatedObj.MaxSurfName = myBE.Name
                End If

                If semiheatedObj.MinUValue > myBE.UValue OrElse semiheatedObj.MinUValue = 0 Then
                    semiheatedObj.MinUValue = myBE.UValue
                    semiheatedObj.MinSurfName = myBE.Name
                End If

                semiheatedObj.TotalArea = semiheatedObj.TotalArea + npoSurf.area

                semiheatedObj.TotalWeightedUValue = semiheatedObj.TotalWeightedUValue + myBE.UValue * npoSurf.area
                semiheatedObj.WeightedUValue = semiheatedObj.TotalWeightedUValue / semiheatedObj.TotalArea
            End If
        Next
    End Sub

End Class
