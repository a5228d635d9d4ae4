Option Strict Off
Option Explicit On

Imports EDSL
Imports TAS3D
Imports TBD

Partial Module modLoadTBD

    Private SplitThickMaterialLayers As Boolean = True

    Public Sub ExportTBDtoIDF(ByVal PM As clsProjectManager)

        ProgStatusText1(PM, FmtStr("STR_ExportStage1of4"))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        PM.TBD.openReadOnly(PM.TBDPath)
        ProgStepShow(PM, False)
        ProgFormShow(PM, True) 'Contine from now on as normal

        ' This stays "NO" when the zero-thickness re-export is off, and that value is what
        ' ReadTBDData then gets.
        Dim OrigTBDPath As String = "NO"

        If PM.Options.ReExportZeroThicknessBE Then
            '--- 1) Export additional 3D file
            '   a) make a copy of the T3D file, with a modified name in a temp folder, for put the exports
            Dim OrigT3DPath As String = PM.TBD.Building.path3DFile
            If String.IsNullOrEmpty(OrigT3DPath) OrElse System.IO.File.Exists(OrigT3DPath) = False Then
                MsgBox(FmtStr("LBL_Bad3DPath"), MsgBoxStyle.Critical, FmtStr("LBL_CannotContinue"))
                PM.TBD.close()
                If System.Runtime.InteropServices.Marshal.IsComObject(PM.TBD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(PM.TBD)
                Exit Sub
            End If
            Dim T3DPath As String = OrigT3DPath.ToLowerInvariant
            ' The path is lowercased first so Replace finds ".t3d" whatever the case of the
            ' extension. Each pass adds one "z", e.g. "b.t3d" becomes "bz.t3d", then "bzz.t3d",
            ' until the name is free. The copy sits in the same folder as the original.
            Do While IO.File.Exists(T3DPath) 'the statement !!! is OK, if the copy already exists, a "z" is appended
                T3DPath = T3DPath.Replace(".t3d", "z.t3d")
            Loop

            '   b) Copy the TBD file into a temp folder, with a modified name, because the T3Dexport will edit the whole BE and create a temp file
            OrigTBDPath = PM.TBDPath.ToLowerInvariant
            Do While IO.File.Exists(OrigTBDPath) '! see comment above
                OrigTBDPath = OrigTBDPath.Replace(".tbd", "z.tbd")
            Loop

            'c) make copies of the original files
            System.IO.File.Copy(OrigT3DPath, T3DPath)
            System.IO.File.Copy(PM.TBDPath, OrigTBDPath)

            '   d) use the TAS3D API to modify the geometry in memory
            Dim T3DDoc As TAS3D.T3DDocument
            T3DDoc = New TAS3D.T3DDocument
            T3DDoc.Open(T3DPath)

            Dim nCount As Integer = 1
            ' Elements are read from index 1 up to the first index that returns Nothing.
            Do While (Not T3DDoc.Building.GetElement(nCount) Is Nothing)

                'Set the width od all Elements to Zero
                T3DDoc.Building.GetElement(nCount).width = 0


                nCount = nCount + 1
            Loop

            '   e) export the model from the modyfied T3D file to the temp TBD
            T3DDoc.Export(2 ^ 0, 2 ^ 0, 2 ^ 0 + 2 ^ 1 + 2 ^ 2 + 2 ^ 3, -1, -1, 0, OrigTBDPath, 0)

            T3DDoc.Close()

            If System.Runtime.InteropServices.Marshal.IsComObject(T3DDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(T3DDoc)
            ' Only the modified T3D copy is deleted. The original T3D is not touched, and the new
            ' TBD at OrigTBDPath is left for ReadTBDData.
            System.IO.File.Delete(T3DPath)


        End If

        '2) Start a bunch of transformations of the TBD by using standard read functions

        ProgStatusText1(PM, FmtStr("STR_ExportStage2of4"))

        ProgStepValue(PM, 0)
        ProgStepShow(PM, True)
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()


        ReadTBDData(PM, OrigTBDPath)


        ' From here on every step works on PM.IDF alone, since the TBD is closed and released.
        PM.TBD.close()
        If System.Runtime.InteropServices.Marshal.IsComObject(PM.TBD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(PM.TBD)
        PM.TBD = Nothing

        ProgStatusText1(PM, FmtStr("STR_ExportStage3of4"))
        ProgStageShow(PM, True)
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        Dim counter As Long = 0
        Dim maxLoop As Long = 15


        TI_MoveToZero(PM)

        counter += 1
        ' Division with "/" gives a Double, e.g. counter 3 of 15 gives 20 percent. Thirteen steps
        ' add to counter, so the bar tops out near 87 percent.
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()


        TI_FlattenAroundZero(PM)

        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()


        TI_SurfaceZoneIndices(PM)

        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()


        TI_RotateSurfNorth(PM)

        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        ' 0 and 360 are both treated as no rotation, so the second flatten only runs after a real
        ' turn.
        If PM.IDF.NorthAngle <> 0 AndAlso PM.IDF.NorthAngle <> 360 Then
            TI_FlattenAroundZero(PM)
        End If

        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        TI_UntangleSurfaces(PM)


        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        TI_ProcessFrames(PM)

        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        TI_ProcessLinks(PM)

        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        TI_RenameSurfaces(PM)

        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        TI_IDFSurfaceTypes(PM)


        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        If PM.Options.UnusedConstructions = False Then
            TI_CheckConstructionsUsed(PM)
        End If

        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        If PM.Options.InternalConditions Then
            TI_IDFRenameZoneLists(PM)
        End If

        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        If PM.Options.InternalConditions Then
            TI_FlagIgnoreScheds(PM)
        End If

        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        If PM.Options.InternalConditions Then
            TI_IDFChangeSchedNames(PM)
        End If

        counter += 1
        ProgStageValue(PM, 100 * (counter / maxLoop))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        ' This runs before TI_FinalChecks so that windows made from glass walls, which copy the
        ' wall's full outline, are included in the four-vertex check.
        TI_ResolveGlassWalls(PM)

        TI_FinalChecks(PM)

        '2) Now write the output IDF...

        Dim SChedPath As String = PM.IDFPath 'provide the schedule.csv file in the same folder and with same file pattern as the file name
        ' Drops the last four characters and adds a suffix, e.g. "C:\out\model.idf" becomes
        ' "C:\out\model schedules.csv". This assumes a three-letter extension.
        SChedPath = Left(PM.IDFPath, Len(PM.IDFPath) - 4)
        SChedPath &= " schedules.csv"

        ProgStatusText1(PM, FmtStr("STR_ExportStage4of4"))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        OutputIDF(PM, SChedPath)

        ProgStageShow(PM, False)
        ProgRefresh(PM)

        'Write a log file

        If PM.IDF.LogFileString <> "" Then WriteExportLogFile(PM.IDFPath, PM.IDF.LogFileString)


        'Write the CSV schedule file

        WriteScheduleCSV(PM, SChedPath)

        ' End stops the whole program at once. Under automation the sub returns to its caller
        ' instead.
        If PM.Options.Automation = False Then
            MsgBox(FmtStr("STR_FileExportCompletedSuccessfully"), MsgBoxStyle.Information, FmtStr("LBL_IDFConversionWizard"))
            End
        End If

    End Sub



    Public Sub TI_ResolveGlassWalls(ByVal PM As clsProjectManager)

        'A utilty to identify any glass walls (typically these are ones highlighted in red in teh TBDView as being microscopic windows embedded in walls.

        'If we find any then we put the micro window area into the wall, stripping out the IDF window.

        'Typically the TBD window on a wall will have zero dimensions

        Dim surfMax As Long = PM.IDF.Surfaces.Count - 1
        Dim mySurf As clsIDFSurface = Nothing
        Dim dummyWallCount As Integer = 0

        For SurfID As Long = 0 To surfMax

            mySurf = PM.IDF.Surfaces.Item(SurfID)

            Dim myConstructionIndex As Integer = ConstructionNameToIndex(PM, mySurf.ConstructionName, True)

            If myConstructionIndex = -789 Then Continue For 'We don't process IRTs

            If PM.IDF.Constructions.Item(myConstructionIndex).IsGlass Then

                If mySurf.OBoundaryCondition = OBC.Adiabatic Then AddCommentToLogFile(PM, FmtStr("STR_FoundAdiabaticGlassWall"))

                dummyWallCount += 1

                'Strip all the windows if this is a wall built from glass construction

                For i = 0 To mySurf.FenSurfIndex.Count - 1
                    ' The windows are flagged rather than removed from the list, so the indices
                    ' other surfaces hold in FenSurfIndex still point at the right entries.
                    PM.IDF.FenestrationSurfaces.Item(mySurf.FenSurfIndex.Item(i)).IsTheReverseSide = True
                Next i
                mySurf.FenSurfIndex.Clear()

                'If we are surrounded by air then add the glass surface as a window, but we don't do this for Air to Ground

                If mySurf.OBoundaryCondition <> OBC.Ground Then
                    CreateWindowFromWall(PM, mySurf)
                    ' This name must match the one CreateDummyConstruction gives the construction
                    ' it adds below.
                    mySurf.ConstructionName = FmtStr("LBL_DummyConstruction")
                    ' The window is made before this, so it keeps the wall's original outline
                    ' while the wall grows 1 mm each way around it.
                    ExpandSurface(mySurf, 0.001)
                End If

            End If
        Next SurfID


        ' The dummy construction and material are added once, however many walls were converted.
        If dummyWallCount > 0 Then

            AddCommentToLogFile(PM, FmtStr("STR_DummyGlassWallsInfo"))

            CreateDummyConstruction(PM)

        End If

    End Sub

    ''' <summary>
    ''' Thickness 0.1 m over conductivity 0.000001 W/m-K gives 100000 m2K/W, so the dummy wall
    ''' carries almost no heat and the window in it does the work.
    ''' </summary>
    Public Sub CreateDummyConstruction(ByVal PM As clsProjectManager)

        Dim myConstruction As New clsIDFConstruction
        myConstruction.Name = FmtStr("LBL_DummyConstruction")
        myConstruction.IsUsed = True
        myConstruction.MaterialName.Add(FmtStr("LBL_DummyMaterial"))
        PM.IDF.Constructions.Add(myConstruction)

        Dim NewMaterial As New clsIDFMaterial
        NewMaterial.Name = FmtStr("LBL_DummyMaterial")
        NewMaterial.Thickness = 0.1
        NewMaterial.Conductivity = 0.000001
        NewMaterial.Density = 1
        NewMaterial.SpecificHeat = 100
        NewMaterial.ThermalAbs = 0.9
        NewMaterial.SolarAbs = 0.5
        NewMaterial.VisibleAbs = 1
        PM.IDF.Materials.Add(NewMaterial)

    End Sub

    ''' <summary>
    ''' Works on the bounding box: only vertices on an axis minimum or maximum move, and an axis
    ''' where the surface is flat (min = max) is left alone, so the plane is kept. Example: a wall
    ''' at y = 2 spanning x 0..5 and z 0..3 with magnitude 0.001 becomes x -0.001..5.001, z
    ''' -0.001..3.001, y still 2. A negative magnitude shrinks the surface. A vertex that lies
    ''' between the extremes does not move.
    ''' </summary>
    Public Sub ExpandSurface(ByRef mySurf As clsIDFSurface, ByVal magnitude As Single)

        'Expands a planar surface in its own plane, mitring the corners, by a magnitude (+/-) specified

        'First we establish what type of surface we have - if no one coordinate is the same for all vertices, it is a tilted surface.

        Dim minX As Single = 99999
        Dim maxX As Single = -99999
        Dim minY As Single = 99999
        Dim maxY As Single = -99999
        Dim minZ As Single = 99999
        Dim maxZ As Single = -99999

        For i = 0 To mySurf.VH.NumVerts - 1

            If mySurf.VH.XCoord(i) < minX Then minX = mySurf.VH.XCoord(i)
            If mySurf.VH.YCoord(i) < minY Then minY = mySurf.VH.YCoord(i)
            If mySurf.VH.ZCoord(i) < minZ Then minZ = mySurf.VH.ZCoord(i)

            If mySurf.VH.XCoord(i) > maxX Then maxX = mySurf.VH.XCoord(i)
            If mySurf.VH.YCoord(i) > maxY Then maxY = mySurf.VH.YCoord(i)
            If mySurf.VH.ZCoord(i) > maxZ Then maxZ = mySurf.VH.ZCoord(i)


        Next i

        Dim newMinX As Single = minX
        Dim newMinY As Single = minY
        Dim newMinZ As Single = minZ

        Dim newMaxX As Single = maxX
        Dim newMaxY As Single = maxY
        Dim newMaxZ As Single = maxZ

        If minX <> maxX Then
            newMinX -= magnitude
            newMaxX += magnitude
        End If

        If minY <> maxY Then
            newMinY -= magnitude
            newMaxY += magnitude
        End If

        If minZ <> maxZ Then
            newMinZ -= magnitude
            newMaxZ += magnitude
        End If

        For i = 0 To mySurf.VH.NumVerts - 1

            ' Exact equality is sound here because each min and max was read from this same array.
            If mySurf.VH.XCoord(i) = minX Then mySurf.VH.XCoord(i) = newMinX
            If mySurf.VH.YCoord(i) = minY Then mySurf.VH.YCoord(i) = newMinY
            If mySurf.VH.ZCoord(i) = minZ Then mySurf.VH.ZCoord(i) = newMinZ

            If mySurf.VH.XCoord(i) = maxX Then mySurf.VH.XCoord(i) = newMaxX
            If mySurf.VH.YCoord(i) = maxY Then mySurf.VH.YCoord(i) = newMaxY
            If mySurf.VH.ZCoord(i) = maxZ Then mySurf.VH.ZCoord(i) = newMaxZ

        Next i


    End Sub


    ''' <summary>
    ''' The "_99" suffix gives the new window a name built from its wall's name.
    ''' </summary>
    Public Sub CreateWindowFromWall(ByVal PM As clsProjectManager, ByVal myWall As clsIDFSurface)

        Dim myFS As New clsIDFFenestrationSurface

        myFS.BuildingSurfaceName = myWall.Name
        myFS.ConstructionName = myWall.ConstructionName
        myFS.PaVH.CopyVH(myWall.VH)
        myFS.Name = myWall.Name & "_99"

        PM.IDF.FenestrationSurfaces.Add(myFS)


    End Sub


    ''' <summary>
    ''' The offset comes from building surfaces only, and fenestration is moved by the same amount
    ''' so windows stay on their host walls. With no surfaces the offsets stay at 9999999.
    ''' </summary>
    Public Sub TI_MoveToZero(ByVal PM As clsProjectManager)

        Dim xOffSet As Single = 9999999
        Dim yOffSet As Single = 9999999
        Dim zOffSet As Single = 9999999

        'Find the minimum value for x, y and z for the overall OS

        For Each mySurf As clsIDFSurface In PM.IDF.Surfaces
            For i = 0 To mySurf.noVertices - 1
                If mySurf.VH.XCoord(i) < xOffSet Then xOffSet = mySurf.VH.XCoord(i)
                If mySurf.VH.YCoord(i) < yOffSet Then yOffSet = mySurf.VH.YCoord(i)
                If mySurf.VH.ZCoord(i) < zOffSet Then zOffSet = mySurf.VH.ZCoord(i)
            Next i
        Next mySurf

        'Moves all surfaces so that all coordinate values are referenced to a vector of zero

        For Each mySurf As clsIDFSurface In PM.IDF.Surfaces
            For i = 0 To mySurf.noVertices - 1
                mySurf.VH.XCoord(i) = mySurf.VH.XCoord(i) - xOffSet
                mySurf.VH.YCoord(i) = mySurf.VH.YCoord(i) - yOffSet
                mySurf.VH.ZCoord(i) = mySurf.VH.ZCoord(i) - zOffSet
            Next i
        Next mySurf


        'Moves all EXPFS's so that all coordinate values are referenced to a vector of zero

        For Each myFen As clsIDFFenestrationSurface In PM.IDF.FenestrationSurfaces
            ' The frame outline is moved with the pane's vertex count, so both are expected to
            ' have the same number of vertices.
            For i = 0 To myFen.noVertices - 1
                myFen.PaVH.XCoord(i) = myFen.PaVH.XCoord(i) - xOffSet
                myFen.PaVH.YCoord(i) = myFen.PaVH.YCoord(i) - yOffSet
                myFen.PaVH.ZCoord(i) = myFen.PaVH.ZCoord(i) - zOffSet

                myFen.FrVH.XCoord(i) = myFen.FrVH.XCoord(i) - xOffSet
                myFen.FrVH.YCoord(i) = myFen.FrVH.YCoord(i) - yOffSet
                myFen.FrVH.ZCoord(i) = myFen.FrVH.ZCoord(i) - zOffSet
            Next i
        Next myFen

    End Sub


    Private Sub CreateIRTConstructionAndMaterial(ByVal PM As clsProjectManager)

        Dim myConstruction As New clsIDFConstruction
        myConstruction.Name = "IRTConstruction"
        myConstruction.IsIRT = True
        myConstruction.IsUsed = True
        myConstruction.MaterialName.Add("IRTMaterial")
        PM.IDF.Constructions.Add(myConstruction)

        Dim NewMaterial As New clsIDFMaterial
        NewMaterial.Name = "IRTMaterial"
        NewMaterial.Thickness = 0
        NewMaterial.Conductivity = 0
        NewMaterial.Density = 0
        NewMaterial.SpecificHeat = 0
        NewMaterial.ThermalAbs = 0
        NewMaterial.SolarAbs = 0
        NewMaterial.VisibleAbs = 0
        NewMaterial.IsIRT = True
        PM.IDF.Materials.Add(NewMaterial)

    End Sub


    Public Sub TI_FinalChecks(ByVal PM As clsProjectManager)


        'Internal Windows . . most of this code is now in frames.

        '***********************************************************

        'Ensure IRTs are applied globally in the IDF.  This was to resolve IR issues with the original RadSim and
        'provide a mechanism to fix IRTs globally back into the IDF.   ver 3.20

        For Each mySurf As clsIDFSurface In PM.IDF.Surfaces

            If mySurf.noVertices < 3 Then Continue For
            ' The IRT construction and material are added at most once, on the first surface with
            ' at least three vertices that uses them.
            If mySurf.ConstructionName = "IRTConstruction" Then
                AddCommentToLogFile(PM, FmtStr("STR_NoNullInIDF"))
                CreateIRTConstructionAndMaterial(PM)
                Exit For
            End If

        Next mySurf

        '********************************************************

        'Post warnings if lighting functions have been included in the model.

        'Of course if the user provided the lighting functions then they are
        'probably going to be less than worried about including them!

        For Each Sch As clsEXPCompactSchedule In PM.IDF.EXPCompactSchedules
            ' Exit For keeps the warning to one line per schedule collection, so it can appear
            ' twice at most. Schedules flagged IgnoreMe do not count.
            If Sch.IgnoreMe = False AndAlso Sch.FlagExtra = 1 Then

                AddCommentToLogFile(PM, FmtStr("STR_LtFuncsNotIncluded"))
                Exit For
            End If
        Next Sch

        For Each Sch As clsIDFAnnualSchedule In PM.IDF.AnnualSchedules
            If Sch.FlagExtra = 1 Then

                AddCommentToLogFile(PM, FmtStr("STR_LtFuncsNotIncluded"))
                Exit For
            End If
        Next Sch
        '*****************************************************************

        For Each myP As clsIDFPane In PM.IDF.Panes
            If myP.SolarTrans = 0 Then AddCommentToLogFile(PM, FmtStr("FMT_PaneHasZeroSolarTrans", myP.Name))
        Next myP

        '*******************************************************************

        'Warn that any window gas layers are assumed to be air
        If PM.IDF.WindowGases.Count > 0 Then AddCommentToLogFile(PM, FmtStr("STR_WindowGasAssumedAir"))

        '*******************************************************************

        For Each myFS As clsIDFFenestrationSurface In PM.IDF.FenestrationSurfaces
            If myFS.PaVH.NumVerts <> 4 Then AddCommentToLogFile(PM, FmtStr("FMT_FSNotFourVertices", myFS.Name))
        Next myFS

    End Sub


    ''' <summary>
    ''' Flags a compact schedule as ignored when it holds a single entry with a constant 0 or 1,
    ''' e.g. an always-on occupancy schedule. Temperature and humidity schedules are never flagged.
    ''' </summary>
    Public Sub TI_FlagIgnoreScheds(ByVal PM As clsProjectManager)

        'Scheds are directly lifted from the TBD - but need reading into the IDF -
        'this happens only in the main IDF.

        For Each EA As clsEXPCompactSchedule In PM.IDF.EXPCompactSchedules

            'Flag Temperature schedules, only process non temperature type schedules
            If EA.SchedTypeLimits <> "Temperature" AndAlso EA.Length = 1 AndAlso EA.HourInfo(0).Length = 1 AndAlso EA.SchedTypeLimits <> "RelativeHumidity" Then
                ' AndAlso checks the lengths first, so the index 0 reads above only happen when
                ' the entries exist.
                If EA.HourInfo(0).HrValue(0) = 1 OrElse EA.HourInfo(0).HrValue(0) = 0 Then
                    EA.IgnoreMe = True
                End If
            End If
        Next EA

    End Sub

End Module
