''' <summary>
''' Each public routine here turns one object, stored as consecutive field strings in myArray
''' starting at Index (the object's name field), into an object appended to a collection on PM.IDF;
''' a few set a single value on PM.IDF instead. Fields are walked with NextValue, whose False result
''' means the object has no more fields. Values are read with RemovePunctuation, FindNameInputFW or
''' FindNameInputBW and converted with CSng, CLng or CShort. Most routines test the last expected
''' field with EndsInSemicolon and call ErrorAndExit with a message key and code when fields follow
''' where the object should have ended. A runtime error before the Add, such as a failed conversion,
''' jumps to the local hell handler, which reports ErrorBadFile with a code unique to the routine,
''' so that object is not stored. Objects refer to each other only by name strings, except
''' ExtractIDFDataWindowDoor, which looks up its parent in PM.IDF.Surfaces and so needs that surface
''' extracted first.
''' </summary>
Module modExtractData


    ''' <summary>
    ''' Reads a special day in field order name, start date, duration and day type, and appends it
    ''' to PM.IDF.SpecialDays. As in most routines below, the Do loop is a single pass used for its
    ''' Exit Do: running out of fields leaves early with the properties read so far, while reaching
    ''' ErrorAndExit means another field follows the day type.
    ''' </summary>
    Public Sub ExtractIDFDataSpecialDay(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        ' A failed conversion, for example CLng on a duration field holding text, jumps to hell,
        ' so ErrorBadFile reports 0006 and the special day is not added.
        On Error GoTo hell
        Dim tmpSpecialDay As clsIDFSpecialDay

        tmpSpecialDay = New clsIDFSpecialDay

        Do
            ' The name comes from the field at Index itself; each later field is reached by one
            ' NextValue call, and a False result keeps the class defaults for every property not
            ' yet read.
            tmpSpecialDay.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpSpecialDay.StartDateString = RemovePunctuation(myArray(Index))
            If NextValue(Index, myArray) = False Then Exit Do
            ' A blank duration field becomes 1, so a special day that gives only a name and a
            ' start date lasts one day; any other text must convert with CLng, which rounds a
            ' fractional value to a whole number.
            If RemovePunctuation(myArray(Index)) = "" Then
                tmpSpecialDay.Duration = 1
            Else
                tmpSpecialDay.Duration = CLng(RemovePunctuation(myArray(Index)))
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            ' A blank day type becomes holiday; a non-blank one is stored as written, with its
            ' case unchanged.
            If RemovePunctuation(myArray(Index)) = "" Then
                tmpSpecialDay.DayTypeName = "holiday"
            Else
                tmpSpecialDay.DayTypeName = RemovePunctuation(myArray(Index))
            End If
            ' The day type must be the object's last field; if it does not end the object,
            ' ErrorAndExit reports 0034 with the special day's name.
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSpecialDay", tmpSpecialDay.Name), "0034")
        Loop

        PM.IDF.SpecialDays.Add(tmpSpecialDay)
        Exit Sub
hell:
        ErrorBadFile(PM, "0006")

    End Sub

    ''' <summary>
    ''' Reads one material into PM.IDF.Materials. KeyWord selects one of three field layouts:
    ''' material:nomass, material:infraredtransparent, or the full layered layout for any other
    ''' keyword. The comparisons are exact, so KeyWord must arrive in lower case or it falls into
    ''' the full layout.
    ''' </summary>
    Public Sub ExtractIDFDataMaterial(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal KeyWord As String, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpMaterial As clsIDFMaterial
        Dim tmpString As String = ""

        tmpMaterial = New clsIDFMaterial

        ' The three absorptances start at -1, so any value left unread, because the fields ran out
        ' or ThermalAbs held text, stays recognisable as unset rather than as zero.
        tmpMaterial.ThermalAbs = -1
        tmpMaterial.SolarAbs = -1
        tmpMaterial.VisibleAbs = -1

        If KeyWord = "material:nomass" Then
            tmpMaterial.HasProperties = False
            Do
                tmpMaterial.Name = FindNameInputFW(myArray, Index)
                ' The name is field 0; these two calls step over field 1, so ThermResist is read
                ' from field 2 and the three absorptances from fields 3 to 5.
                If NextValue(Index, myArray) = False Then Exit Do
                If NextValue(Index, myArray) = False Then Exit Do
                tmpMaterial.ThermResist = CSng(RemovePunctuation(myArray(Index)))
                If NextValue(Index, myArray) = False Then Exit Do
                tmpMaterial.ThermalAbs = CSng(RemovePunctuation(myArray(Index)))
                If NextValue(Index, myArray) = False Then Exit Do
                tmpMaterial.SolarAbs = CSng(RemovePunctuation(myArray(Index)))
                If NextValue(Index, myArray) = False Then Exit Do
                tmpMaterial.VisibleAbs = CSng(RemovePunctuation(myArray(Index)))
                If EndsInSemicolon(myArray(Index)) = True Then Exit Do
                ' Reached only when the visible absorptance field does not end the object; reports
                ' 0035 with the material's name.
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsMaterial", tmpMaterial.Name), "0035")
            Loop
        ElseIf KeyWord = "material:infraredtransparent" Then
            ' Only the name is read, and the name field itself must end the object; HasProperties
            ' is left at the class default for this layout.
            tmpMaterial.IsIRT = True
            Do
                tmpMaterial.Name = FindNameInputFW(myArray, Index)
                If EndsInSemicolon(myArray(Index)) = True Then Exit Do
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsMaterial", tmpMaterial.Name), "0035")
            Loop
        Else    'non-nomass material object (material or material:airgap)
            tmpMaterial.HasProperties = True
            Do
                tmpMaterial.Name = FindNameInputFW(myArray, Index)
                If NextValue(Index, myArray) = False Then Exit Do
                If NextValue(Index, myArray) = False Then Exit Do
                ' A thickness starting with =$ is rejected by ErrorAndExit with 0124 before CSng
                ' sees it, so it is reported with its own message rather than as the general 0007
                ' failure from the handler.
                If Left(myArray(Index), 2) = "=$" Then
                    ErrorAndExit(PM, FmtStr("FMT_ParametricThicknessNotSupported", tmpMaterial.Name), "0124")
                End If
                ' From here the fields run thickness, conductivity, density and specific heat,
                ' each converted without an IsNumeric test, so text in any of them reaches the
                ' handler with 0007.
                tmpMaterial.Thickness = CSng(RemovePunctuation(myArray(Index)))
                If NextValue(Index, myArray) = False Then Exit Do
                tmpMaterial.Conductivity = CSng(RemovePunctuation(myArray(Index)))
                If NextValue(Index, myArray) = False Then Exit Do
                tmpMaterial.Density = CSng(RemovePunctuation(myArray(Index)))
                If NextValue(Index, myArray) = False Then Exit Do
                tmpMaterial.SpecificHeat = CSng(RemovePunctuation(myArray(Index)))
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                ' ThermalAbs is the only field in this layout tested with IsNumeric; text there
                ' leaves it at -1, while SolarAbs and VisibleAbs below are converted directly and
                ' fail to the handler on text.
                If IsNumeric(tmpString) Then
                    tmpMaterial.ThermalAbs = CSng(tmpString)
                Else
                    'probably AutoCalculate or MediumRough
                End If
                If NextValue(Index, myArray) = False Then Exit Do
                tmpMaterial.SolarAbs = CSng(RemovePunctuation(myArray(Index)))
                If NextValue(Index, myArray) = False Then Exit Do
                tmpMaterial.VisibleAbs = CSng(RemovePunctuation(myArray(Index)))
                If EndsInSemicolon(myArray(Index)) = True Then Exit Do
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsMaterial", tmpMaterial.Name), "0035")
            Loop
        End If

        ' Reached after any of the three layouts exits its loop, including an early exit when
        ' fields ran out, so a partly read material is still stored.
        PM.IDF.Materials.Add(tmpMaterial)
        Exit Sub
hell:
        ErrorBadFile(PM, "0007")

    End Sub

    ''' <summary>
    ''' Reads a construction name and then every following field as a layer name, in file order,
    ''' into MaterialName. The results of NextValue are not tested, so the loop stops only when a
    ''' layer field ends the object.
    ''' </summary>
    Public Sub ExtractIDFDataConstruction(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpConstruction As clsIDFConstruction
        tmpConstruction = New clsIDFConstruction

        tmpConstruction.Name = FindNameInputFW(myArray, Index)
        NextValue(Index, myArray)
        Do
            ' Each pass appends one layer; a construction with three layers takes three passes,
            ' the third stopping at its terminating field without advancing.
            tmpConstruction.MaterialName.Add(FindNameInputBW(myArray, Index))
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            NextValue(Index, myArray)
        Loop

        PM.IDF.Constructions.Add(tmpConstruction)
        Exit Sub
hell:
        ErrorBadFile(PM, "0008")

    End Sub

    ''' <summary>
    ''' Reads a glazing pane in file order: thickness, three solar values, three visible values, two
    ''' infrared emissivities and conductivity. The MissingSolar and MissingVisible flags tell the
    ''' handler which block was being converted when an error occurred, so a failed solar or visible
    ''' block is logged and the pane dropped, while any other failure goes to ErrorBadFile.
    ''' </summary>
    Public Sub ExtractIDFDataPane(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpPane As clsIDFPane
        Dim tmpString As String
        Dim MissingSolar As Boolean = False
        Dim MissingVisible As Boolean = False

        tmpPane = New clsIDFPane
        Do
            tmpPane.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            ' The name is field 0; the two calls before this one step over fields 1 and 2, so
            ' Thickness is read from field 3.
            If NextValue(Index, myArray) = False Then Exit Do

            tmpPane.Thickness = CSng(RemovePunctuation(myArray(Index)))
            If NextValue(Index, myArray) = False Then Exit Do
            ' MissingSolar is True while SolarTrans, FrontSolarRefl and BackSolarRefl are
            ' converted, so text in any of these three fields is reported by the handler as
            ' missing solar properties.
            MissingSolar = True
            tmpPane.SolarTrans = CSng(RemovePunctuation(myArray(Index)))
            If NextValue(Index, myArray) = False Then Exit Do
            tmpPane.FrontSolarRefl = CSng(RemovePunctuation(myArray(Index)))
            If NextValue(Index, myArray) = False Then Exit Do
            tmpPane.BackSolarRefl = CSng(RemovePunctuation(myArray(Index)))
            If NextValue(Index, myArray) = False Then Exit Do
            ' Clearing MissingSolar in the same step that sets MissingVisible keeps at most one
            ' flag True, so the handler always takes a single branch.
            MissingSolar = False
            MissingVisible = True
            tmpPane.VisTrans = CSng(RemovePunctuation(myArray(Index)))
            If NextValue(Index, myArray) = False Then Exit Do
            tmpPane.FrontVisRefl = CSng(RemovePunctuation(myArray(Index)))
            If NextValue(Index, myArray) = False Then Exit Do
            tmpPane.BackVisRefl = CSng(RemovePunctuation(myArray(Index)))
            ' These two calls step over the field after BackVisRefl; FrontIREmiss is read from the
            ' second one.
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            MissingVisible = False
            tmpString = RemovePunctuation(myArray(Index))
            ' A blank front emissivity is logged and set to 0.845; the back face uses the same
            ' default and a blank conductivity becomes 1. Non-blank text still reaches CSng and,
            ' with both flags False, ErrorBadFile with 0009.
            If tmpString = "" Then
                AddCommentToLogFile(PM, FmtStr("FMT_PaneNoFrontIREmissivityAssumed", tmpPane.Name))
                tmpPane.FrontIREmiss = 0.845
            Else
                tmpPane.FrontIREmiss = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If tmpString = "" Then
                AddCommentToLogFile(PM, FmtStr("FMT_PaneNoBackIREmissivityAssumed", tmpPane.Name))
                tmpPane.BackIREmiss = 0.845
            Else
                tmpPane.BackIREmiss = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If tmpString = "" Then
                AddCommentToLogFile(PM, FmtStr("FMT_PaneNoConductivityAssumed", tmpPane.Name))
                tmpPane.Conductivity = 1
            Else
                tmpPane.Conductivity = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            ' Above version 6, seven more fields are stepped over before the terminator test.
            ' OrElse evaluates left to right and stops at the first False, so each term advances
            ' one field and the chain quits once fields run out; with only three of the seven
            ' present, the fourth call returns False and Exit Do keeps the pane.
            If PM.IDF.Version > 6 AndAlso ((NextValue(Index, myArray) = False) OrElse
                                           (NextValue(Index, myArray) = False) OrElse
                                           (NextValue(Index, myArray) = False) OrElse
                                           (NextValue(Index, myArray) = False) OrElse
                                           (NextValue(Index, myArray) = False) OrElse
                                           (NextValue(Index, myArray) = False) OrElse
                                           (NextValue(Index, myArray) = False)) Then Exit Do
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ' Reached only when the field at the end of the version-dependent tail does not end
            ' the object; reports 0036 with the pane's name.
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsGlazMat", tmpPane.Name), "0036")
        Loop

        PM.IDF.Panes.Add(tmpPane)
        Exit Sub
hell:
        ' In the solar and visible cases the handler only logs and returns, without ErrorBadFile
        ' and without the Add, so the pane is left out of PM.IDF.Panes while the rest of the file
        ' continues to import.
        If MissingSolar Then
            AddCommentToLogFile(PM, FmtStr("FMT_SolarPropertiesMissingNotImported", tmpPane.Name))
            'nothing happens here, the material is missing so it won't be imported (make sure does not crash)
        ElseIf MissingVisible Then
            AddCommentToLogFile(PM, FmtStr("FMT_VisiblePropertiesMissingNotImported", tmpPane.Name))
            'nothing happens here, the material is missing so it won't be imported (make sure does not crash)
        Else
            ErrorBadFile(PM, "0009")
        End If

    End Sub

    ''' <summary>
    ''' Reads a gas layer: name, gas type, thickness. A gas type of custom, in any case, is accepted
    ''' even when thickness is not the last field, because its further fields are not read; any
    ''' other type must end at thickness or ErrorAndExit reports 0037.
    ''' </summary>
    Public Sub ExtractIDFDataWindowGas(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpWindowGas As clsIDFWindowGas
        tmpWindowGas = New clsIDFWindowGas
        Do
            tmpWindowGas.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpWindowGas.Gas = RemovePunctuation(myArray(Index))
            If NextValue(Index, myArray) = False Then Exit Do
            tmpWindowGas.Thickness = CSng(RemovePunctuation(myArray(Index)))
            If EndsInSemicolon(myArray(Index)) = True OrElse LCase(tmpWindowGas.Gas) = "custom" Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsWindowGas", tmpWindowGas.Name), "0037")
        Loop

        PM.IDF.WindowGases.Add(tmpWindowGas)
        Exit Sub
hell:
        ErrorBadFile(PM, "0010")

    End Sub

    ''' <summary>
    ''' Reads a zone's orientation, origin, multiplier, ceiling height and volume. Fields that are
    ''' blank or text leave the class defaults in place, except the multiplier and a non-positive
    ''' volume, which get explicit values and a log line.
    ''' </summary>
    Public Sub ExtractIDFDataZone(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpZone As clsIDFZone
        Dim tmpString As String

        tmpZone = New clsIDFZone
        Do
            tmpZone.Name = FindNameInputFW(myArray, Index)

            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpZone.RelativeNorth = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpZone.XOrigin = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpZone.YOrigin = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpZone.ZOrigin = CSng(tmpString)
            End If
            ' ZOrigin was field 4; this pair of calls steps over field 5, so Multiplier is read
            ' from field 6, CeilingHeight from field 7 and Volume from field 8.
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            ' A blank or text multiplier becomes 1 and the zone name is logged; 3 gives 3, and a
            ' fractional value is rounded by CLng, which rounds halves to even, so 2.5 becomes 2.
            If Not IsNumeric(tmpString) Then
                tmpZone.Multiplier = 1
                AddCommentToLogFile(PM, FmtStr("FMT_BadMissingMultiplierZone", tmpZone.Name))
            Else
                tmpZone.Multiplier = CLng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpZone.CeilingHeight = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                'NB does not support "AutoCalculate" but is OK since Volume will be autocalculated in this case 
                tmpZone.Volume = CSng(tmpString)
                ' A numeric volume of 0 or below, for example -20, is logged with its value and
                ' replaced by -1; a text volume fails IsNumeric and leaves Volume unchanged.
                If tmpZone.Volume <= 0 Then
                    AddCommentToLogFile(PM, FmtStr("FMT_BadVolumeSpecifiedAutocalculate", CStr(tmpZone.Volume), tmpZone.Name))
                    tmpZone.Volume = -1 'auto calculate
                End If
            End If
            ' Field 9 is always stepped over, and field 10 too above version 6; the next two calls
            ' then place the terminator test on field 11 for version 6 or lower and on field 12
            ' above it.
            If NextValue(Index, myArray) = False OrElse ((PM.IDF.Version > 6) AndAlso NextValue(Index, myArray) = False) Then Exit Do 'Floor Area
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ' Reached only when the field at that position does not end the object; reports 0038
            ' with the zone's name.
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsZone", tmpZone.Name), "0038")
        Loop

        PM.IDF.Zones.Add(tmpZone)
        Exit Sub
hell:
        ErrorBadFile(PM, "0011")

    End Sub

    ''' <summary>
    ''' Reads a building surface and its vertices. GoTo Skip takes the place of Exit Do because the
    ''' vertex loop is not a single-pass loop, and it still adds a surface that ran out of fields
    ''' early, with only the properties read so far.
    ''' </summary>
    Public Sub ExtractIDFDataSurface(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpSurface As clsIDFSurface
        Dim tmpString As String
        Dim FinishedThisSurface As Boolean = False
        Dim CoordMissing As Boolean = False
        Dim i As Long = 0

        tmpSurface = New clsIDFSurface
        tmpSurface.Name = FindNameInputFW(myArray, Index)
        tmpSurface.VH.ReportedName = tmpSurface.Name
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpSurface.SurfaceType = StringToEnumST(PM, RemovePunctuation(myArray(Index)))
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpSurface.ConstructionName = FindNameInputBW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpSurface.ParentZoneName = FindNameInputBW(myArray, Index)
        ' From version 9.6 one extra field between the zone name and the outside boundary
        ' condition is stepped over; AndAlso makes this call only for those versions.
        If PM.IDF.Version >= 9.6 AndAlso (NextValue(Index, myArray) = False) Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpSurface.OBoundaryCondition = StringToEnumOBC(PM, RemovePunctuation(myArray(Index)))
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpSurface.OBoundCondObjName = FindNameInputBW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        ' The sun and wind exposure fields set the same SunWindExposed flag, so a match in either
        ' field marks the surface exposed; when neither matches, the flag keeps the class default.
        If RemovePunctuation(myArray(Index)).ToLowerInvariant = "sunexposed" Then
            tmpSurface.SunWindExposed = True
        End If
        If NextValue(Index, myArray) = False Then GoTo Skip
        If RemovePunctuation(myArray(Index)).ToLowerInvariant = "windexposed" Then
            tmpSurface.SunWindExposed = True
        End If
        ' These three calls step over two fields, so the loop starts on the first vertex's x
        ' value.
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        ' Each pass stores one x, y, z triple in row i of VH and ends the surface when the z field
        ' ends the object. Index += 1 moves straight to the next triple, so four vertices take 12
        ' fields and leave i at 4.
        Do While FinishedThisSurface = False
            ' CoordMissing is True only while a triple is being converted, so a runtime error
            ' inside a triple is reported by the handler through ErrorAndExit with 0121 and the
            ' surface name, while errors elsewhere give ErrorBadFile 0012.
            CoordMissing = True
            tmpString = RemovePunctuation(myArray(Index))
            ' Text in a coordinate is stopped here by ErrorAndExit with 0151, quoting the text and
            ' the surface name, before CSng could fail on it.
            If Not IsNumeric(tmpString) Then
                ErrorAndExit(PM, FmtStr("FMT_UnrecognisedValueInSurface", tmpString, tmpSurface.Name), "0151")
            End If
            tmpSurface.VH(i, 0) = CSng(RemovePunctuation(myArray(Index)))
            NextValue(Index, myArray)
            tmpString = RemovePunctuation(myArray(Index))
            If Not IsNumeric(tmpString) Then
                ErrorAndExit(PM, FmtStr("FMT_UnrecognisedValueInSurface", tmpString, tmpSurface.Name), "0151")
            End If
            tmpSurface.VH(i, 1) = CSng(RemovePunctuation(myArray(Index)))
            NextValue(Index, myArray)
            tmpString = RemovePunctuation(myArray(Index))
            If Not IsNumeric(tmpString) Then
                ErrorAndExit(PM, FmtStr("FMT_UnrecognisedValueInSurface", tmpString, tmpSurface.Name), "0151")
            End If
            tmpSurface.VH(i, 2) = CSng(RemovePunctuation(myArray(Index)))
            CoordMissing = False
            FinishedThisSurface = EndsInSemicolon(myArray(Index))
            i += 1
            Index += 1
        Loop
Skip:
        PM.IDF.Surfaces.Add(tmpSurface)
        Exit Sub
hell:
        If CoordMissing Then
            ErrorAndExit(PM, FmtStr("FMT_MissingCoordinateForSurface", tmpSurface.Name), "0121")
        Else
            ErrorBadFile(PM, "0012")
        End If

    End Sub
    ''' <summary>
    ''' Builds a four-vertex fenestration surface from a window or door given by offset and size on
    ''' its parent surface. It reads construction and parent names, a frame-and-divider name for
    ''' windows only, then x, y, Length and Height, and places the rectangle in world coordinates
    ''' along the line from the parent's vertex 0 to its vertex 2. The parent must already be in
    ''' PM.IDF.Surfaces.
    ''' </summary>
    Public Sub ExtractIDFDataWindowDoor(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String, ByVal isDoor As Boolean)

        'handles windows and doors that are introduced by keyword at module level
        'we convert window and door keywords to FenestrationSurface objects

        Dim x As Single
        Dim Length As Single
        Dim Height As Single

        On Error GoTo hell

        Dim tmpFenestrationSurface As clsIDFFenestrationSurface
        Dim y As Single
        Dim ParentSurface As clsIDFSurface
        Dim ZData As Single
        Dim X0 As Single
        Dim X2 As Single
        Dim Y0 As Single
        Dim Y2 As Single
        Dim DX As Single
        Dim DY As Single
        Dim BaseLength As Single
        Dim XStart As Single
        Dim XEnd As Single
        Dim YStart As Single
        Dim YEnd As Single
        Dim ZLower As Single
        Dim ZUpper As Single

        tmpFenestrationSurface = New clsIDFFenestrationSurface

        ' KeywordWindow is set only here, which marks objects built from offset and size apart
        ' from those the FenestrationSurface routines read with explicit vertices.
        tmpFenestrationSurface.KeywordWindow = True

        tmpFenestrationSurface.Name = FindNameInputFW(myArray, Index)
        tmpFenestrationSurface.FrVH.ReportedName = tmpFenestrationSurface.Name
        tmpFenestrationSurface.PaVH.ReportedName = tmpFenestrationSurface.Name
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFenestrationSurface.ConstructionName = FindNameInputBW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFenestrationSurface.BuildingSurfaceName = FindNameInputBW(myArray, Index)
        If isDoor = False Then
            ' Windows only: below version 9.6 one extra field is stepped over before the
            ' frame-and-divider name; doors skip the frame field altogether.
            If (PM.IDF.Version < 9.6) AndAlso (NextValue(Index, myArray) = False) Then GoTo Skip
            If NextValue(Index, myArray) = False Then GoTo Skip
            tmpFenestrationSurface.FrameAndDividerName = FindNameInputBW(myArray, Index)
        End If
        ' These two calls step over one field, so x is read from the second one and y, Length and
        ' Height from the three fields after it.
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        x = CSng(FindNameInputBW(myArray, Index))
        If NextValue(Index, myArray) = False Then GoTo Skip
        y = CSng(FindNameInputBW(myArray, Index))
        If NextValue(Index, myArray) = False Then GoTo Skip
        Length = CSng(FindNameInputBW(myArray, Index))
        If NextValue(Index, myArray) = False Then GoTo Skip
        Height = CSng(FindNameInputBW(myArray, Index))
        ' Height must be the last field; otherwise ErrorAndExit reports 0171 with the opening's
        ' name.
        If EndsInSemicolon(myArray(Index)) = False Then
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsWindowOrDoor", tmpFenestrationSurface.Name), "0171")
        End If
Skip:
        ' Also reached when fields ran out early; x, y, Length and Height then keep 0 for anything
        ' unread and the rectangle is still built. The lookup result indexes PM.IDF.Surfaces
        ' directly, so the parent name must resolve.
        ParentSurface = PM.IDF.Surfaces(CInt(SurfaceNameToIndex(PM, tmpFenestrationSurface.BuildingSurfaceName, True)))
        'ASSUME parent is a wall (vertical)
        ZData = 0
        ' Only the x and y of parent vertices 0 and 2 are used: their difference gives the
        ' direction along the ground and Hypot its length. With vertex 0 at (0, 0) and vertex 2 at
        ' (3, 4), DX is 3, DY is 4 and BaseLength is 5.
        X0 = ParentSurface.VH(0, 0)
        X2 = ParentSurface.VH(2, 0)
        Y0 = ParentSurface.VH(0, 1)
        Y2 = ParentSurface.VH(2, 1)
        DX = X2 - X0
        DY = Y2 - Y0
        BaseLength = Hypot(DX, DY)
        ' The opening takes its parent's outside boundary object name rather than reading one of
        ' its own.
        tmpFenestrationSurface.OBoundCondObjName = ParentSurface.OBoundCondObjName

        ' The offset x and the end offset x + Length are scaled by the unit direction. With the
        ' example above, x = 1 and Length = 2 give XStart 0.6, XEnd 1.8, YStart 0.8 and YEnd 2.4.
        XStart = X0 + x * (DX / BaseLength)
        XEnd = X0 + (x + Length) * (DX / BaseLength)
        YStart = Y0 + x * (DY / BaseLength)
        YEnd = Y0 + (x + Length) * (DY / BaseLength)
        ' ZData is fixed at 0, so the opening spans Z from y to y + Height.
        ZLower = ZData + y
        ' With y = 1 and Height = 1.5, ZLower is 1 and ZUpper is 2.5.
        ZUpper = ZData + y + Height

        ' The vertices are stored in the order start-top, start-bottom, end-bottom, end-top: down
        ' the start edge, along the bottom and up the end edge.
        tmpFenestrationSurface.FrVH(0, 0) = XStart
        tmpFenestrationSurface.FrVH(0, 1) = YStart
        tmpFenestrationSurface.FrVH(0, 2) = ZUpper
        tmpFenestrationSurface.FrVH(1, 0) = XStart
        tmpFenestrationSurface.FrVH(1, 1) = YStart
        tmpFenestrationSurface.FrVH(1, 2) = ZLower
        tmpFenestrationSurface.FrVH(2, 0) = XEnd
        tmpFenestrationSurface.FrVH(2, 1) = YEnd
        tmpFenestrationSurface.FrVH(2, 2) = ZLower
        tmpFenestrationSurface.FrVH(3, 0) = XEnd
        tmpFenestrationSurface.FrVH(3, 1) = YEnd
        tmpFenestrationSurface.FrVH(3, 2) = ZUpper

        ' PaVH receives a copy of all four FrVH vertices, so both hold the same rectangle.
        For i As Integer = 0 To 3
            For j As Integer = 0 To 2
                tmpFenestrationSurface.PaVH(i, j) = tmpFenestrationSurface.FrVH(i, j)
            Next
        Next

        PM.IDF.FenestrationSurfaces.Add(tmpFenestrationSurface)
        Exit Sub
hell:
        ErrorBadFile(PM, "0170")

    End Sub

    ''' <summary>
    ''' Reads a fenestration surface with explicit vertices into PM.IDF.FenestrationSurfaces. It
    ''' differs from ExtractIDFDataFenestrationSurface only in stepping over one field, not two,
    ''' between the outside boundary object name and the frame-and-divider name, and in its handler
    ''' code 0167.
    ''' </summary>
    Public Sub ExtractIDFDataFenestrationSurface9(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpFenestrationSurface As clsIDFFenestrationSurface
        Dim FinishedThisSurface As Boolean = False
        Dim tmpString As String
        Dim i As Long = 0

        tmpFenestrationSurface = New clsIDFFenestrationSurface

        tmpFenestrationSurface.Name = FindNameInputFW(myArray, Index)
        tmpFenestrationSurface.FrVH.ReportedName = tmpFenestrationSurface.Name
        tmpFenestrationSurface.PaVH.ReportedName = tmpFenestrationSurface.Name
        If NextValue(Index, myArray) = False Then GoTo Skip
        ' The field after the name is stepped over, so the construction name comes from the second
        ' field after the name.
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFenestrationSurface.ConstructionName = FindNameInputBW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFenestrationSurface.BuildingSurfaceName = FindNameInputBW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFenestrationSurface.OBoundCondObjName = FindNameInputBW(myArray, Index)
        If (NextValue(Index, myArray) = False) OrElse (NextValue(Index, myArray) = False) Then GoTo Skip
        tmpFenestrationSurface.FrameAndDividerName = FindNameInputBW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpString = RemovePunctuation(myArray(Index))
        ' The multiplier is only checked: a value above 1 raises a debug message and is not
        ' stored, so the surface is imported as a single opening.
        If IsNumeric(tmpString) Then
            If CDbl(tmpString) > 1 Then DBGMSG(PM, "Multiplier on fen. surface")
        End If
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        ' The same vertex loop as for building surfaces, without numeric checks: each triple goes
        ' into row i of FrVH and is copied into PaVH, and text in a coordinate reaches the handler
        ' with 0167.
        Do While FinishedThisSurface = False
            tmpFenestrationSurface.FrVH(i, 0) = CSng(RemovePunctuation(myArray(Index)))
            tmpFenestrationSurface.PaVH(i, 0) = tmpFenestrationSurface.FrVH(i, 0)
            NextValue(Index, myArray)
            tmpFenestrationSurface.FrVH(i, 1) = CSng(RemovePunctuation(myArray(Index)))
            tmpFenestrationSurface.PaVH(i, 1) = tmpFenestrationSurface.FrVH(i, 1)
            NextValue(Index, myArray)
            tmpFenestrationSurface.FrVH(i, 2) = CSng(RemovePunctuation(myArray(Index)))
            tmpFenestrationSurface.PaVH(i, 2) = tmpFenestrationSurface.FrVH(i, 2)
            FinishedThisSurface = EndsInSemicolon(myArray(Index))
            i += 1
            Index += 1
        Loop
Skip:
        PM.IDF.FenestrationSurfaces.Add(tmpFenestrationSurface)
        Exit Sub
hell:
        ErrorBadFile(PM, "0167")

    End Sub

    ''' <summary>
    ''' Reads a fenestration surface with explicit vertices; three calls before the
    ''' frame-and-divider name step over two fields, and any conversion failure is reported by the
    ''' handler with 0013.
    ''' </summary>
    Public Sub ExtractIDFDataFenestrationSurface(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)
        On Error GoTo hell

        Dim tmpFenestrationSurface As clsIDFFenestrationSurface
        Dim FinishedThisSurface As Boolean = False
        Dim tmpString As String
        Dim i As Long = 0

        tmpFenestrationSurface = New clsIDFFenestrationSurface

        tmpFenestrationSurface.Name = FindNameInputFW(myArray, Index)
        tmpFenestrationSurface.FrVH.ReportedName = tmpFenestrationSurface.Name
        tmpFenestrationSurface.PaVH.ReportedName = tmpFenestrationSurface.Name
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFenestrationSurface.ConstructionName = FindNameInputBW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFenestrationSurface.BuildingSurfaceName = FindNameInputBW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFenestrationSurface.OBoundCondObjName = FindNameInputBW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFenestrationSurface.FrameAndDividerName = FindNameInputBW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpString = RemovePunctuation(myArray(Index))
        If IsNumeric(tmpString) Then
            If CDbl(tmpString) > 1 Then DBGMSG(PM, "Multiplier on fen. surface")
        End If
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        Do While FinishedThisSurface = False
            tmpFenestrationSurface.FrVH(i, 0) = CSng(RemovePunctuation(myArray(Index)))
            tmpFenestrationSurface.PaVH(i, 0) = tmpFenestrationSurface.FrVH(i, 0)
            NextValue(Index, myArray)
            tmpFenestrationSurface.FrVH(i, 1) = CSng(RemovePunctuation(myArray(Index)))
            tmpFenestrationSurface.PaVH(i, 1) = tmpFenestrationSurface.FrVH(i, 1)
            NextValue(Index, myArray)
            tmpFenestrationSurface.FrVH(i, 2) = CSng(RemovePunctuation(myArray(Index)))
            tmpFenestrationSurface.PaVH(i, 2) = tmpFenestrationSurface.FrVH(i, 2)
            FinishedThisSurface = EndsInSemicolon(myArray(Index))
            i += 1
            Index += 1
        Loop
Skip:
        PM.IDF.FenestrationSurfaces.Add(tmpFenestrationSurface)
        Exit Sub
hell:
        ErrorBadFile(PM, "0013")

    End Sub

    ''' <summary>
    ''' Reads an internal mass: name, construction, zone and surface area; above version 9.5 one
    ''' extra field before the area is stepped over. The area must end the object or ErrorAndExit
    ''' reports 0039.
    ''' </summary>
    Public Sub ExtractIDFDataInternalMass(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpInternalMass As clsIDFInternalMass

        tmpInternalMass = New clsIDFInternalMass
        Do
            tmpInternalMass.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpInternalMass.ConstructionName = FindNameInputBW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpInternalMass.ZoneName = FindNameInputBW(myArray, Index)
            If PM.IDF.Version > 9.5 AndAlso (NextValue(Index, myArray) = False) Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            tmpInternalMass.SurfaceArea = CSng(RemovePunctuation(myArray(Index)))
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsIntMass", tmpInternalMass.Name), "0039")
        Loop

        PM.IDF.InternalMasses.Add(tmpInternalMass)
        Exit Sub
hell:
        ErrorBadFile(PM, "0014")

    End Sub

    ''' <summary>
    ''' Reads occupancy: zone, schedule, calculation method, the three alternative occupancy
    ''' figures, radiant and sensible fractions, and the activity schedule. Blank or text numeric
    ''' fields keep the class defaults, except the sensible fraction, which becomes -1.
    ''' </summary>
    Public Sub ExtractIDFDataPeople(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpPeople As clsIDFPeople
        Dim tmpString As String

        tmpPeople = New clsIDFPeople

        Do
            tmpPeople.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpPeople.ZoneName = FindNameInputBW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpPeople.NOPSchedName = FindNameInputBW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpPeople.NOPCalculationMethod = RemovePunctuation(myArray(Index))
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpPeople.NumberOfPeople = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpPeople.PeoplePerFloorArea = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpPeople.FloorAreaPerPerson = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpPeople.FractionRadiant = CSng(RemovePunctuation(myArray(Index)))
            End If
            If NextValue(Index, myArray) = False Then Exit Do

            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpPeople.SensHeatFraction = CSng(tmpString)
            Else
                ' SensHeatFraction is -1 whenever its field is blank or text, so later code can
                ' tell an unset fraction from 0.
                tmpPeople.SensHeatFraction = -1
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpPeople.ActLevelSchedName = FindNameInputBW(myArray, Index)
            'do various NextValues, values ignored at present
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            If PM.IDF.Version > 9.5 AndAlso ((NextValue(Index, myArray) = False) OrElse
                                             (NextValue(Index, myArray) = False) OrElse
                                             (NextValue(Index, myArray) = False) OrElse
                                             (NextValue(Index, myArray) = False) OrElse
                                             (NextValue(Index, myArray) = False) OrElse
                                             (NextValue(Index, myArray) = False) OrElse
                                             (NextValue(Index, myArray) = False)) Then Exit Do
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsPeopleData", tmpPeople.Name), "0040")
        Loop

        PM.IDF.People.Add(tmpPeople)
        Exit Sub
hell:
        ErrorBadFile(PM, "0015")

    End Sub

    ''' <summary>
    ''' Reads lights: zone, schedule, design level method, the three alternative power figures and
    ''' the radiant fraction, leaving blank or text numeric fields at the class defaults.
    ''' </summary>
    Public Sub ExtractIDFDataLights(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpLights As clsIDFLights
        Dim tmpString As String

        tmpLights = New clsIDFLights

        Do
            tmpLights.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpLights.ZoneName = FindNameInputBW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpLights.SchedName = FindNameInputBW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpLights.DesLvlCalcMethod = RemovePunctuation(myArray(Index))
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpLights.LightingLevel = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpLights.WattsPerFloorArea = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpLights.WattsPerPerson = CSng(tmpString)
            End If
            ' Two calls step over the field after WattsPerPerson; FractionRadiant is read from the
            ' second one.
            If (NextValue(Index, myArray) = False) OrElse (NextValue(Index, myArray) = False) Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpLights.FractionRadiant = CSng(tmpString)
            End If
            ' Six fields after FractionRadiant are stepped over, plus two above version 9.5,
            ' before the terminator test; OrElse stops at the first call that finds no field.
            If (NextValue(Index, myArray) = False) _
                    OrElse (NextValue(Index, myArray) = False) _
                    OrElse (NextValue(Index, myArray) = False) _
                    OrElse (NextValue(Index, myArray) = False) _
                    OrElse (NextValue(Index, myArray) = False) _
                    OrElse (NextValue(Index, myArray) = False) _
                    OrElse (PM.IDF.Version > 9.5 AndAlso ((NextValue(Index, myArray) = False) OrElse
                                                          (NextValue(Index, myArray) = False))) Then Exit Do
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsLightsData", tmpLights.Name), "0041")
        Loop

        PM.IDF.Lights.Add(tmpLights)
        Exit Sub
hell:
        ErrorBadFile(PM, "0016")

    End Sub

    ''' <summary>
    ''' Reads electric, gas or other equipment into PM.IDF.Equipments. Both branches read the same
    ''' nine fields; they differ only in how many trailing fields must come before the terminator:
    ''' one when KeyWord is electricequipment, two for any other keyword.
    ''' </summary>
    Public Sub ExtractIDFDataEquipment(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal KeyWord As String, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpEquipment As clsIDFEquipment
        Dim tmpString As String

        tmpEquipment = New clsIDFEquipment

        If KeyWord = "electricequipment" Then
            Do
                tmpEquipment.Name = FindNameInputFW(myArray, Index)
                If NextValue(Index, myArray) = False Then Exit Do
                tmpEquipment.ZoneName = FindNameInputBW(myArray, Index)
                If NextValue(Index, myArray) = False Then Exit Do
                tmpEquipment.SchedName = FindNameInputBW(myArray, Index)
                If NextValue(Index, myArray) = False Then Exit Do
                tmpEquipment.DesLvlCalcMethod = RemovePunctuation(myArray(Index))
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                If IsNumeric(tmpString) Then
                    tmpEquipment.DesignLevel = CSng(tmpString)
                End If
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                If IsNumeric(tmpString) Then
                    tmpEquipment.WattsPerFloorArea = CSng(tmpString)
                End If
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                If IsNumeric(tmpString) Then
                    tmpEquipment.WattsPerPerson = CSng(tmpString)
                End If
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                If IsNumeric(tmpString) Then
                    tmpEquipment.FractionLatent = CSng(tmpString)
                End If
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                If IsNumeric(tmpString) Then
                    tmpEquipment.FractionRadiant = CSng(tmpString)
                End If
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                If IsNumeric(tmpString) Then
                    tmpEquipment.FractionLost = CSng(tmpString)
                End If
                ' Exits both when no field follows FractionLost and when the next field ends the
                ' object; only a next field that exists and does not end the object reaches
                ' ErrorAndExit 0042.
                If (NextValue(Index, myArray) = False) OrElse (EndsInSemicolon(myArray(Index)) = True) Then Exit Do
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsEquipData", tmpEquipment.Name), "0042")
            Loop
        Else 'OtherEquipment or gasequipment
            Do
                tmpEquipment.Name = FindNameInputFW(myArray, Index)
                If NextValue(Index, myArray) = False Then Exit Do
                tmpEquipment.ZoneName = FindNameInputBW(myArray, Index)
                If NextValue(Index, myArray) = False Then Exit Do
                tmpEquipment.SchedName = FindNameInputBW(myArray, Index)
                If NextValue(Index, myArray) = False Then Exit Do
                tmpEquipment.DesLvlCalcMethod = RemovePunctuation(myArray(Index))
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                If IsNumeric(tmpString) Then
                    tmpEquipment.DesignLevel = CSng(tmpString)
                End If
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                If IsNumeric(tmpString) Then
                    tmpEquipment.WattsPerFloorArea = CSng(tmpString)
                End If
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                If IsNumeric(tmpString) Then
                    tmpEquipment.WattsPerPerson = CSng(tmpString)
                End If
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                If IsNumeric(tmpString) Then
                    tmpEquipment.FractionLatent = CSng(tmpString)
                End If
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                If IsNumeric(tmpString) Then
                    tmpEquipment.FractionRadiant = CSng(tmpString)
                End If
                If NextValue(Index, myArray) = False Then Exit Do
                tmpString = RemovePunctuation(myArray(Index))
                If IsNumeric(tmpString) Then
                    tmpEquipment.FractionLost = CSng(tmpString)
                End If
                ' Here two trailing fields are stepped over, and the second must end the object.
                If (NextValue(Index, myArray) = False) OrElse (NextValue(Index, myArray) = False) OrElse (EndsInSemicolon(myArray(Index)) = True) Then Exit Do
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsEquipData", tmpEquipment.Name), "0042")
            Loop
        End If

        PM.IDF.Equipments.Add(tmpEquipment)
        Exit Sub
hell:
        ErrorBadFile(PM, "0017")

    End Sub

    ''' <summary>
    ''' Reads zone infiltration: zone, schedule, flow method and the four alternative flow figures,
    ''' leaving blank or text figures at the class defaults.
    ''' </summary>
    Public Sub ExtractIDFDataInfiltration(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        'handles both ZoneInfiltration:DesignFlowRate and ZoneInfiltration:EffectiveLeakageArea objects
        'ZoneInfiltration:EffectiveLeakageArea is "mapped" to ZoneInfiltration:DesignFlowRate at module level

        On Error GoTo hell

        Dim tmpInfiltration As clsIDFInfiltration
        Dim tmpString As String

        tmpInfiltration = New clsIDFInfiltration

        Do
            tmpInfiltration.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpInfiltration.ZoneName = FindNameInputBW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpInfiltration.SchedName = FindNameInputBW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpInfiltration.DesFlowRateCalcMethod = RemovePunctuation(myArray(Index))
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpInfiltration.DesFlowRate = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpInfiltration.FlowPerFloorArea = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpInfiltration.FlowPerExtSurfArea = CSng(tmpString)
            End If
            If NextValue(Index, myArray) = False Then Exit Do
            tmpString = RemovePunctuation(myArray(Index))
            If IsNumeric(tmpString) Then
                tmpInfiltration.AirChangesPerHour = CSng(tmpString)
            End If
            'we can assume ConstantTermCoefficient is "1" and ignore the following
            If (NextValue(Index, myArray) = False) OrElse
                    (NextValue(Index, myArray) = False) OrElse
                    (NextValue(Index, myArray) = False) OrElse
                    (NextValue(Index, myArray) = False) _
                    OrElse (EndsInSemicolon(myArray(Index)) = True) Then Exit Do
            ' Reached only when all four fields after AirChangesPerHour exist and the fourth does
            ' not end the object; reports 0043 with the object's name.
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsInfData", tmpInfiltration.Name), "0043")
        Loop

        PM.IDF.Infiltrations.Add(tmpInfiltration)
        Exit Sub
hell:
        ErrorBadFile(PM, "0018")

    End Sub

    ''' <summary>
    ''' Reads a zone control thermostat: name, zone and control type schedule, then the remaining
    ''' fields in pairs, of which only the second of each pair is collected into ControlName.
    ''' </summary>
    Public Sub ExtractIDFDataThermostatZC(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpTherm As clsIDFThermostatZC
        Dim LoopEnded As Boolean = False

        tmpTherm = New clsIDFThermostatZC

        tmpTherm.Name = FindNameInputFW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpTherm.ZoneName = FindNameInputBW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpTherm.ControlTypeSchedName = FindNameInputBW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        ' With remaining fields T1, N1, T2, N2, the first pass moves from T1 to N1, adds N1 and
        ' moves on to T2; the second pass adds N2 and stops because N2 ends the object. A blank
        ' second field also stops the loop without adding it.
        Do
            NextValue(Index, myArray)
            If Not String.IsNullOrEmpty(FindNameInputBW(myArray, Index)) Then 'a blank control name ends the list
                tmpTherm.ControlName.Add(FindNameInputBW(myArray, Index))
            Else
                LoopEnded = True
            End If
            If EndsInSemicolon(myArray(Index)) = True Then
                LoopEnded = True
            Else
                NextValue(Index, myArray)
            End If
        Loop Until LoopEnded = True
Skip:
        PM.IDF.ThermostatZCs.Add(tmpTherm)
        Exit Sub
hell:
        ErrorBadFile(PM, "0019")

    End Sub

    Public Sub ExtractIDFDataThermDualSetpoint(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpTherm As clsIDFThermSetpoint

        tmpTherm = New clsIDFThermSetpoint

        ' TSType is 3 here and in ExtractIDFDataThermSingleSetpoint, which fill both schedule
        ' names, 1 in the heating-only routine and 2 in the cooling-only routine.
        tmpTherm.TSType = 3

        Do
            tmpTherm.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpTherm.HeatSetpointSchedName = FindNameInputBW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpTherm.CoolSetpointSchedName = FindNameInputBW(myArray, Index)
            ' The cooling schedule must end the object; otherwise ErrorAndExit reports 0044 with
            ' the thermostat's name.
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsThermData", tmpTherm.Name), "0044")
        Loop

        PM.IDF.ThermSetpoints.Add(tmpTherm)
        Exit Sub
hell:
        ErrorBadFile(PM, "0020")

    End Sub

    Public Sub ExtractIDFDataThermHeatSetpoint(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpTherm As clsIDFThermSetpoint

        tmpTherm = New clsIDFThermSetpoint

        ' Heating only: just HeatSetpointSchedName is filled, and it must end the object or 0045
        ' is reported.
        tmpTherm.TSType = 1

        Do
            tmpTherm.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpTherm.HeatSetpointSchedName = FindNameInputBW(myArray, Index)
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsThermData", tmpTherm.Name), "0045")
        Loop

        PM.IDF.ThermSetpoints.Add(tmpTherm)
        Exit Sub
hell:
        ErrorBadFile(PM, "0021")

    End Sub

    Public Sub ExtractIDFDataThermCoolSetpoint(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpTherm As clsIDFThermSetpoint

        tmpTherm = New clsIDFThermSetpoint


        ' Cooling only: just CoolSetpointSchedName is filled, and it must end the object or 0046
        ' is reported.
        tmpTherm.TSType = 2
        Do
            tmpTherm.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpTherm.CoolSetpointSchedName = FindNameInputBW(myArray, Index)
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsThermData", tmpTherm.Name), "0046")
        Loop

        PM.IDF.ThermSetpoints.Add(tmpTherm)
        Exit Sub
hell:
        ErrorBadFile(PM, "0022")

    End Sub

    Public Sub ExtractIDFDataThermSingleSetpoint(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpTherm As clsIDFThermSetpoint
        tmpTherm = New clsIDFThermSetpoint

        ' A single setpoint is stored with TSType 3 and the same schedule name for heating and
        ' cooling.
        tmpTherm.TSType = 3
        Do
            tmpTherm.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpTherm.HeatSetpointSchedName = FindNameInputBW(myArray, Index)
            tmpTherm.CoolSetpointSchedName = tmpTherm.HeatSetpointSchedName
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsThermData", tmpTherm.Name), "0134")
        Loop

        PM.IDF.ThermSetpoints.Add(tmpTherm)
        Exit Sub
hell:
        ErrorBadFile(PM, "0135")

    End Sub
    ''' <summary>
    ''' Reads an interval day schedule: name, one stepped-over field, the interpolation flag, then
    ''' time and value pairs into the parallel lists Hours, Minutes and Values until a value ends
    ''' the object.
    ''' </summary>
    Public Sub ExtractIDFDataDayScheduleInterval(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpSchedInt As clsIDFDayScheduleCompact
        Dim tmpString As String = ""
        Dim LoopEnded As Boolean = False

        tmpSchedInt = New clsIDFDayScheduleCompact

        tmpSchedInt.Name = FindNameInputFW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpString = FindNameInputBW(myArray, Index)
        ' Only yes, in any case, turns interpolation on; any other text leaves DoInterpolate at
        ' the class default.
        If LCase(tmpString) = "yes" Then tmpSchedInt.DoInterpolate = True
        If NextValue(Index, myArray) = False Then GoTo Skip
        Do
            ' A pair may start with an until prefix or be a bare time. A field until 18:30 is
            ' longer than six characters, so its last five characters 18:30 give hour 18 and
            ' minute 30; a field of just until takes the time from the next field. A bare 24:00
            ' gives 24 and 0.
            If LCase(Left(myArray(Index), 5)) = "until" Then
                tmpString = RemovePunctuation(myArray(Index))
                If Len(tmpString) > 6 Then 'value on same line
                    tmpString = Right(tmpString, 5)
                    tmpSchedInt.Hours.Add(CLng(Split(tmpString, ":")(0)))
                    tmpSchedInt.Minutes.Add(CLng(Split(tmpString, ":")(1)))
                Else 'value on next line
                    NextValue(Index, myArray)
                    tmpString = RemovePunctuation(myArray(Index))
                    tmpSchedInt.Hours.Add(CLng(Split(tmpString, ":")(0)))
                    tmpSchedInt.Minutes.Add(CLng(Split(tmpString, ":")(1)))
                End If
                NextValue(Index, myArray)

                tmpSchedInt.Values.Add(CSng(RemovePunctuation(myArray(Index))))
                If EndsInSemicolon(myArray(Index)) = True Then LoopEnded = True
                ' Index is bumped directly past the value field, so the next pass starts on the
                ' following time field; the three lists grow by one entry per pair.
                Index += 1
            Else
                tmpString = RemovePunctuation(myArray(Index))
                tmpSchedInt.Hours.Add(CLng(Split(tmpString, ":")(0)))
                tmpSchedInt.Minutes.Add(CLng(Split(tmpString, ":")(1)))
                NextValue(Index, myArray)

                tmpSchedInt.Values.Add(CSng(RemovePunctuation(myArray(Index))))
                If EndsInSemicolon(myArray(Index)) = True Then LoopEnded = True
                Index += 1
            End If
        Loop Until LoopEnded = True
Skip:
        PM.IDF.DaySchedInterval.Add(tmpSchedInt)
        Exit Sub
hell:
        ErrorBadFile(PM, "0139")

    End Sub

    ''' <summary>
    ''' Reads a week schedule made of groups: one or more day-type tokens closed by a comma, then a
    ''' day schedule name. Tokens map to DSchedNames slots: 0 weekdays, 1 to 5 Monday to Friday, 6
    ''' Saturday, 7 Sunday, 8 holidays, 9 all days. Groups repeat until a day schedule name ends the
    ''' object.
    ''' </summary>
    Public Sub ExtractIDFDataWkScheduleCompact(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        'Handles Week:Compact, Week:Daily, Week:Monthly and Week:YearwithinMonths
        'As of notes, Week:Compact considers weekends, but could also be "through" weeks
        'In other keywords mentioned, tend to use "through" weeks

        Dim tmpString As String = ""
        ' SlotFilled records which of the ten slots have been assigned, so the all-other-days
        ' tokens fill only slots 0 to 8 that are still empty.
        Dim SlotFilled(9) As Boolean
        Dim Loop3Ended As Boolean = False
        Dim j As Long = 0
        Dim DaySchedName As String
        Dim StrSplit As List(Of String)

        On Error GoTo hell

        Dim tmpSchedWkOth As clsIDFWeekScheduleOther

        tmpSchedWkOth = New clsIDFWeekScheduleOther

        tmpSchedWkOth.Name = FindNameInputFW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        Do Until Loop3Ended = True
            tmpString = RemovePunctuation(myArray(Index))
            ' A leading for and the character after it are dropped, so for weekdays becomes
            ' weekdays; tokens on later fields are collected until a field ends with a comma or
            ' semicolon.
            If LCase(Left(tmpString, 3)) = "for" Then
                tmpString = Right(tmpString, Len(tmpString) - 4)
            End If
            StrSplit = New List(Of String)
            StrSplit.Add(Trim(tmpString))
            Do Until EndsInCommaOrSemicolon(myArray(Index))
                Index += 1
                j += 1
                tmpString = RemovePunctuation(myArray(Index))
                StrSplit.Add(Trim(tmpString))
            Loop
            Index += 1
            ' The field after the token list holds the day schedule name; if it ends the object,
            ' this is the last group.
            DaySchedName = FindNameInputBW(myArray, Index)
            If EndsInSemicolon(myArray(Index)) = True Then Loop3Ended = True

            For j = 0 To StrSplit.Count - 1
                Select Case LCase(StrSplit(CInt(j)))
                    Case "weekdays", "weekday", "wkdays", "wkday"
                        tmpSchedWkOth.DSchedNames(0) = DaySchedName
                        SlotFilled(0) = True
                    Case "mondays", "monday", "mons", "mon"
                        tmpSchedWkOth.DSchedNames(1) = DaySchedName
                        SlotFilled(1) = True
                        ' Naming any single weekday sets PM.IDF.SplitWeekdays, a flag held on
                        ' PM.IDF rather than on this schedule and not cleared in this routine.
                        PM.IDF.SplitWeekdays = True
                    Case "tuesdays", "tuesday", "tues", "tue"
                        tmpSchedWkOth.DSchedNames(2) = DaySchedName
                        SlotFilled(2) = True
                        PM.IDF.SplitWeekdays = True
                    Case "wednesdays", "wednesday", "weds", "wed"
                        tmpSchedWkOth.DSchedNames(3) = DaySchedName
                        SlotFilled(3) = True
                        PM.IDF.SplitWeekdays = True
                    Case "thursdays", "thursday", "thus", "thu"
                        tmpSchedWkOth.DSchedNames(4) = DaySchedName
                        SlotFilled(4) = True
                        PM.IDF.SplitWeekdays = True
                    Case "fridays", "friday", "fris", "fri"
                        tmpSchedWkOth.DSchedNames(5) = DaySchedName
                        SlotFilled(5) = True
                        PM.IDF.SplitWeekdays = True
                    Case "saturdays", "saturday", "sats", "sat"
                        tmpSchedWkOth.DSchedNames(6) = DaySchedName
                        SlotFilled(6) = True
                    Case "sundays", "sunday", "suns", "sun"
                        tmpSchedWkOth.DSchedNames(7) = DaySchedName
                        SlotFilled(7) = True
                    Case "holidays", "holiday", "hols", "hol"
                        tmpSchedWkOth.DSchedNames(8) = DaySchedName
                        SlotFilled(8) = True
                    Case "weekends", "weekend", "wkends", "wkend"
                        tmpSchedWkOth.DSchedNames(6) = DaySchedName 'technically only allows one schedule for both weekend days, but not an issue for the module level
                        tmpSchedWkOth.DSchedNames(7) = DaySchedName
                        SlotFilled(6) = True
                        SlotFilled(7) = True
                    Case "alldays", "all"
                        tmpSchedWkOth.DSchedNames(9) = DaySchedName
                        SlotFilled(9) = True
                    ' With weekdays in a first group and allotherdays in a second, the first fills
                    ' slot 0 and, through the copy below, slots 1 to 5; the second fills only 6, 7
                    ' and 8. Written the other way round, allotherdays would fill all of 0 to 8
                    ' first.
                    Case "allotherdays", "allothdays", "otherdays", "othdays", "allother", "alloth"
                        For i2 As Short = 0 To 8
                            If SlotFilled(i2) = False Then
                                tmpSchedWkOth.DSchedNames(i2) = DaySchedName
                                SlotFilled(i2) = True
                            End If
                        Next
                End Select
            Next
            ' This copy runs after every group, so once slot 0 has a name, slots 1 to 5 are reset
            ' to it each time, replacing any single-weekday name set by an earlier or later group.
            If tmpSchedWkOth.DSchedNames(0) <> "" Then
                For j = 1 To 5
                    tmpSchedWkOth.DSchedNames(j) = tmpSchedWkOth.DSchedNames(0)
                    SlotFilled(j) = True
                Next
            End If
            ' A non-empty slot 9 likewise overwrites slots 0 to 8 after every group, so an alldays
            ' token takes precedence over every other token in the schedule.
            If tmpSchedWkOth.DSchedNames(9) <> "" Then
                For j = 0 To 8
                    tmpSchedWkOth.DSchedNames(j) = tmpSchedWkOth.DSchedNames(9)
                    SlotFilled(j) = True
                Next
            End If
            ' Moves from the day schedule name field to the first field of the next group.
            Index += 1
        Loop
Skip:
        PM.IDF.WeekSchedOther.Add(tmpSchedWkOth)
        Exit Sub
hell:
        ErrorBadFile(PM, "0140")

    End Sub

    ''' <summary>
    ''' Builds a nested compact annual schedule: a through field starts a new week schedule in
    ''' WScheds, a for field starts a day schedule in the current week, and an until field adds a
    ''' time and value to the current day. Week names are the annual name plus W and a count, day
    ''' names the week name plus D and a count, for example Sched W 0 D 1. MaxValue records the
    ''' largest value read.
    ''' </summary>
    Public Sub ExtractIDFDataAnnScheduleCompact(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        Dim DayCount As Long
        Dim ValueCount As Long

        On Error GoTo hell

        Dim tmpSchedAnn As clsIDFAnnualSchedule
        Dim tmpSchedWk As clsIDFWeekScheduleCompact = Nothing
        Dim tmpSchedDay As clsIDFDayScheduleCompact = Nothing
        Dim j As Long = 0
        Dim Loop2Ended As Boolean = False
        Dim w As Long = 0
        Dim tmpString As String
        Dim tmpstring2 As String
        Dim maxValue As Single = 0

        'new syntax - every schedule must begin with a "Through" week-set followed by a "For" day-set, and finish with an "Until" time line and value.

        tmpSchedAnn = New clsIDFAnnualSchedule

        tmpSchedAnn.Identifiers.Add(0) 'to provide at least one Identifier
        ' ASType is 1 here, 2 in ExtractIDFDataScheduleYear, 3 in ExtractIDFDataFileSched and 4 in
        ' ExtractIDFDataConstantSched, recording which routine built the schedule.
        tmpSchedAnn.ASType = 1
        tmpSchedAnn.Name = FindNameInputFW(myArray, Index)
        ' Either the name field or the one after it may end the object; otherwise parsing starts
        ' on the second field after the name.
        If EndsInSemicolon(myArray(Index)) = True Then
            Loop2Ended = True
        Else
            NextValue(Index, myArray)
        End If
        If EndsInSemicolon(myArray(Index)) = True Then
            Loop2Ended = True
        Else
            NextValue(Index, myArray)
        End If

        Do Until Loop2Ended
            ' j counts passes; beyond 10000 ErrorOhHeck reports 0122, which stops input that never
            ' reaches a terminator.
            If j > 10000 Then ErrorOhHeck(PM, "0122")
            j += 1
            ' Loop2Ended is taken from the current field before that field is parsed, so a
            ' terminating field is still handled in this pass; the until branch also sets it after
            ' reading its value.
            Loop2Ended = EndsInSemicolon(myArray(Index))
            tmpstring2 = LCase(RemovePunctuation(myArray(Index)))
            tmpstring2 = tmpstring2.Replace(" ", "")
            'we  accept "through", "for" in any order, repeatedly
            If LCase(Left(myArray(Index), 7)) = "through" Then
                tmpSchedWk = New clsIDFWeekScheduleCompact
                tmpSchedWk.Name = tmpSchedAnn.Name & " W " & w
                tmpSchedAnn.WScheds.Add(tmpSchedWk)
                w += 1
                DayCount = 0
                tmpString = RemovePunctuation(myArray(Index))
                ' Text on the through field longer than eight characters is split at its first
                ' colon and the trimmed remainder becomes EndDayString; when there is no colon,
                ' one is inserted after the seven letters of through so the split still works.
                ' Shorter fields leave EndDayString to the continuation fields below.
                If Len(tmpString) > 8 Then 'note values in through cannot be on a new line
                    If tmpString.Contains(":") = False Then
                        tmpString = tmpString.Insert(7, ":")
                    End If
                    tmpSchedWk.EndDayString = Trim(Split(tmpString, ":")(1))
                Else
                    tmpString = ""
                End If
                ' Continuation fields up to a comma or semicolon are appended to EndDayString with
                ' no separator.
                Do Until EndsInCommaOrSemicolon(myArray(Index))
                    Index += 1 'just rejoin the next line.
                    tmpString = RemovePunctuation(myArray(Index))
                    tmpString = Trim(tmpString)
                    tmpSchedWk.EndDayString = tmpSchedWk.EndDayString & Trim(tmpString)
                Loop
                Index += 1
            ElseIf LCase(Left(myArray(Index), 3)) = "for" Then
                tmpSchedDay = New clsIDFDayScheduleCompact
                ' A for field needs a through field before it; with no current week schedule the
                ' resulting error goes to the handler and 0023 is reported.
                tmpSchedDay.Name = tmpSchedWk.Name & " D " & DayCount
                tmpSchedDay.DoInterpolate = False
                tmpSchedWk.DScheds.Add(tmpSchedDay)
                DayCount += 1
                ValueCount = 0
                tmpString = RemovePunctuation(myArray(Index))
                ' Right with Len minus 4 drops for and one separator, so for weekdays becomes
                ' weekdays; continuation fields are joined without spaces, so weekdays followed by
                ' holidays becomes weekdaysholidays.
                If Len(tmpString) > 3 Then 'values cannot be on a new line
                    tmpString = Right(tmpString, Len(tmpString) - 4)
                Else
                    tmpString = ""
                End If
                tmpSchedDay.DayTypesString = Trim(tmpString)
                Do Until EndsInCommaOrSemicolon(myArray(Index))
                    Index += 1
                    tmpString = RemovePunctuation(myArray(Index))
                    tmpString = Trim(tmpString)
                    tmpSchedDay.DayTypesString = tmpSchedDay.DayTypesString & Trim(tmpString)
                Loop
                Index += 1
            ElseIf LCase(Left(myArray(Index), 5)) = "until" Then
                tmpString = RemovePunctuation(myArray(Index))
                ' The time is parsed as in ExtractIDFDataDayScheduleInterval: the last five
                ' characters of a long until field, or the next field when until stands alone.
                If Len(tmpString) > 6 Then 'value on same line
                    tmpString = Right(tmpString, 5)
                    tmpSchedDay.Hours.Add(CLng(Split(tmpString, ":")(0)))
                    tmpSchedDay.Minutes.Add(CLng(Split(tmpString, ":")(1)))
                Else 'value on next line
                    NextValue(Index, myArray)
                    tmpString = RemovePunctuation(myArray(Index))
                    tmpSchedDay.Hours.Add(CLng(Split(tmpString, ":")(0)))
                    tmpSchedDay.Minutes.Add(CLng(Split(tmpString, ":")(1)))
                End If
                NextValue(Index, myArray)
                tmpSchedDay.Values.Add(CSng(RemovePunctuation(myArray(Index))))
                ' maxValue starts at 0, so values 0.2, 1.5 and 0.8 give 1.5, while a schedule
                ' whose values are all negative reports 0.
                If tmpSchedDay.Values(CInt(ValueCount)) > maxValue Then maxValue = tmpSchedDay.Values(CInt(ValueCount))
                If EndsInSemicolon(myArray(Index)) = True Then Loop2Ended = True
                ValueCount += 1
                Index += 1
            ElseIf tmpstring2 = "interpolate:yes" Then
                tmpSchedDay.DoInterpolate = True
                Index += 1
            ElseIf tmpstring2 = "interpolate:no" Then
                tmpSchedDay.DoInterpolate = False
                Index += 1
            ElseIf LCase(Left(tmpstring2, 11)) = "interpolate" Then
                'we do nothing but should have been caught above.
                DBGMSG(PM, "Unexpected setting for interpolation in schedule.")
                Index += 1
            ElseIf LCase(myArray(Index - 1)) = "through" OrElse LCase(myArray(Index - 1)) = "through:" Then
                Index -= 1
            ElseIf LCase(myArray(Index - 1)) = "until" OrElse LCase(myArray(Index - 1)) = "until:" Then
                Index -= 1
            ElseIf LCase(myArray(Index - 1)) = "for" OrElse LCase(myArray(Index - 1)) = "for:" Then
                Index -= 1
            Else
                ' Any other field stops the import through ErrorAndExit with 0047, quoting the
                ' unrecognised text.
                ErrorAndExit(PM, FmtStr("FMT_UnrecognisedInput", (RemovePunctuation(myArray(Index)))), "0047")
            End If
        Loop


        ' Assigned after the loop, so MaxValue covers every day schedule of every week in this
        ' annual schedule.
        tmpSchedAnn.MaxValue = maxValue

        PM.IDF.AnnualSchedules.Add(tmpSchedAnn)
        Exit Sub
hell:
        ErrorBadFile(PM, "0023")

    End Sub

    ''' <summary>
    ''' Reads a window frame: width, two stepped-over fields, conductance, one stepped-over field,
    ''' then solar absorptance, visible absorptance and emissivity. There is no terminator test, so
    ''' fields after the emissivity are ignored, and running out early still adds the frame.
    ''' </summary>
    Public Sub ExtractIDFDataFrame(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpFrame As clsIDFFrame

        tmpFrame = New clsIDFFrame

        tmpFrame.Name = FindNameInputFW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFrame.FrameWidth = CSng(RemovePunctuation(myArray(Index)))
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFrame.FrameConductance = CSng(RemovePunctuation(myArray(Index)))
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFrame.FrameSolarAbs = CSng(RemovePunctuation(myArray(Index)))
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFrame.FrameVisibleAbs = CSng(RemovePunctuation(myArray(Index)))
        If NextValue(Index, myArray) = False Then GoTo Skip
        tmpFrame.FrameEmissivity = CSng(RemovePunctuation(myArray(Index)))
Skip:
        PM.IDF.Frames.Add(tmpFrame)
        Exit Sub
hell:
        ErrorBadFile(PM, "0024")

    End Sub

    ''' <summary>
    ''' Reads a humidistat: zone and the lower and upper limit schedule names; the upper limit must
    ''' end the object or ErrorAndExit reports 0048.
    ''' </summary>
    Public Sub ExtractIDFDataHumidistat(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpHumidistat As clsIDFHumidistat

        tmpHumidistat = New clsIDFHumidistat

        Do
            tmpHumidistat.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpHumidistat.ZoneName = FindNameInputBW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpHumidistat.LowerLimSchedName = FindNameInputBW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpHumidistat.UpperLimSchedName = FindNameInputBW(myArray, Index)
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsHumsData", tmpHumidistat.Name), "0048")
        Loop

        PM.IDF.Humidistats.Add(tmpHumidistat)
        Exit Sub
hell:
        ErrorBadFile(PM, "0025")

    End Sub

    ''' <summary>
    ''' Adds no object; it sets only PM.IDF.NorthAngle from the field after the name, or the field
    ''' after that when the first reads load calc.
    ''' </summary>
    Public Sub ExtractIDFDataBuilding(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpString As String

        NextValue(Index, myArray)
        If LCase(RemovePunctuation(myArray(Index))) = "load calc" Then NextValue(Index, myArray) 'EP-Quick may have load calc here
        tmpString = RemovePunctuation(myArray(Index))
        If IsNumeric(tmpString) Then
            PM.IDF.NorthAngle = CSng(tmpString)
        Else
            PM.IDF.NorthAngle = 0 'default value
        End If

        Exit Sub
hell:
        ErrorBadFile(PM, "0026")

    End Sub

    ''' <summary>
    ''' Reads two consecutive fields: vertex entry direction into VertexEntryCW, then the coordinate
    ''' system into CoordsRelative. Relative sets CoordsRelative, and world, absolute,
    ''' worldcoordinatesystem and wcs all clear it; other text in either field goes to ErrorAndExit.
    ''' </summary>
    Public Sub ExtractIDFDataGlobalGeom(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpString As String
        Dim tmpstring2 As String

        NextValue(Index, myArray)

        tmpString = RemovePunctuation(myArray(Index))
        tmpstring2 = LCase(tmpString)

        Select Case tmpstring2
            Case "cw", "clockwise"
                PM.IDF.VertexEntryCW = True
            Case "ccw", "countercw", "counterclockwise", "counter-clockwise", "acw", "anticw", "anticlockwise", "anti-clockwise"
                PM.IDF.VertexEntryCW = False
            Case Else
                ErrorAndExit(PM, FmtStr("FMT_UnrecognisedDirectionVertexEntry", tmpString), "0049")
        End Select

        NextValue(Index, myArray)

        If LCase(RemovePunctuation(myArray(Index))) = "relative" Then
            PM.IDF.CoordsRelative = True
        ElseIf LCase(RemovePunctuation(myArray(Index))) = "world" Then
            PM.IDF.CoordsRelative = False
        ElseIf LCase(RemovePunctuation(myArray(Index))) = "absolute" Then
            PM.IDF.CoordsRelative = False
        ElseIf LCase(RemovePunctuation(myArray(Index))) = "worldcoordinatesystem" Then
            PM.IDF.CoordsRelative = False
        ElseIf LCase(RemovePunctuation(myArray(Index))) = "wcs" Then
            PM.IDF.CoordsRelative = False
        Else
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedCoordSystem", RemovePunctuation(myArray(Index))), 145)
        End If

        Exit Sub
hell:
        ErrorBadFile(PM, "0027")

    End Sub

    ''' <summary>
    ''' Reads a year schedule: after the name one field is stepped over, then week ranges follow in
    ''' groups of five fields: week schedule name, two stepped-over fields, end month and end day.
    ''' Any of the first four fields of a group ending the object is error 0050; the end day ending
    ''' it finishes the loop. One group adds one entry to each of the four lists.
    ''' </summary>
    Public Sub ExtractIDFDataScheduleYear(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpSchedAnn As clsIDFAnnualSchedule
        Dim Loop2Ended As Boolean = False

        tmpSchedAnn = New clsIDFAnnualSchedule
        tmpSchedAnn.Identifiers.Add(0) 'to provide at least one Identifier
        tmpSchedAnn.ASType = 2
        tmpSchedAnn.Name = FindNameInputFW(myArray, Index)
        If NextValue(Index, myArray) = False Then GoTo Skip
        If NextValue(Index, myArray) = False Then GoTo Skip
        Do Until Loop2Ended = True
            If EndsInSemicolon(myArray(Index)) = True Then
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedAnn.Name), "0050")
            Else
                tmpSchedAnn.WeekSchedNames.Add(RemovePunctuation(myArray(Index)))
                NextValue(Index, myArray)
            End If
            If EndsInSemicolon(myArray(Index)) = True Then
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedAnn.Name), "0050")
            Else
                NextValue(Index, myArray)
            End If
            If EndsInSemicolon(myArray(Index)) = True Then
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedAnn.Name), "0050")
            Else
                NextValue(Index, myArray)
            End If
            If EndsInSemicolon(myArray(Index)) = True Then
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedAnn.Name), "0050")
            Else
                tmpSchedAnn.WSEndMonth.Add(CLng(RemovePunctuation(myArray(Index)))) 'from users guide, set to higher number if later start in year
                NextValue(Index, myArray)
            End If
            If EndsInSemicolon(myArray(Index)) = True Then Loop2Ended = True
            tmpSchedAnn.WSEndMDay.Add(CLng(RemovePunctuation(myArray(Index))))
            ' WSEndMDay and WSEndYDay receive the same end-day number from the same field.
            tmpSchedAnn.WSEndYDay.Add(CLng(RemovePunctuation(myArray(Index)))) '"EndDay up to 365(366 in leap years)
            NextValue(Index, myArray)
        Loop
Skip:
        PM.IDF.AnnualSchedules.Add(tmpSchedAnn)
        Exit Sub
hell:
        ErrorBadFile(PM, "0028")

    End Sub

    ''' <summary>
    ''' Reads a week schedule with one day schedule per day type: the first field after the name
    ''' fills slot 7, the next six fill slots 1 to 6, and the eighth fills slot 8, using the same
    ''' slot map as ExtractIDFDataWkScheduleCompact. Any of the first seven of these fields ending
    ''' the object is error 0051.
    ''' </summary>
    Public Sub ExtractIDFDataWeekSchedOther(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpSchedWkOth As clsIDFWeekScheduleOther
        Dim i As Long
        Dim Done As Boolean

        tmpSchedWkOth = New clsIDFWeekScheduleOther
        tmpSchedWkOth.Name = FindNameInputFW(myArray, Index)
        If EndsInSemicolon(myArray(Index)) = True Then
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedWkOth.Name), "0051")
        Else
            NextValue(Index, myArray)
        End If
        tmpSchedWkOth.DSchedNames(7) = FindNameInputBW(myArray, Index)
        For i = 1 To 6
            If EndsInSemicolon(myArray(Index)) = True Then
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedWkOth.Name), "0051")
            Else
                NextValue(Index, myArray)
            End If
            tmpSchedWkOth.DSchedNames(i) = FindNameInputBW(myArray, Index)
        Next i
        If EndsInSemicolon(myArray(Index)) = True Then
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedWkOth.Name), "0051")
        Else
            NextValue(Index, myArray)
        End If
        tmpSchedWkOth.DSchedNames(8) = FindNameInputBW(myArray, Index)

        Done = False
        ' When slots 1 to 5 name the same day schedule it is copied into slot 0; if any of them
        ' differs, slot 0 keeps the class default and PM.IDF.SplitWeekdays is set.
        If tmpSchedWkOth.DSchedNames(1) = tmpSchedWkOth.DSchedNames(2) AndAlso
            tmpSchedWkOth.DSchedNames(1) = tmpSchedWkOth.DSchedNames(3) AndAlso
            tmpSchedWkOth.DSchedNames(1) = tmpSchedWkOth.DSchedNames(4) AndAlso
            tmpSchedWkOth.DSchedNames(1) = tmpSchedWkOth.DSchedNames(5) Then
            tmpSchedWkOth.DSchedNames(0) = tmpSchedWkOth.DSchedNames(1)
            Done = True
        End If
        If Done = False Then PM.IDF.SplitWeekdays = True

        PM.IDF.WeekSchedOther.Add(tmpSchedWkOth)
        Exit Sub
hell:
        ErrorBadFile(PM, "0029")

    End Sub

    ''' <summary>
    ''' Reads an hourly day schedule: the field after the name is stepped over and the next 24
    ''' fields fill HourValues 0 to 23. Any field up to hour 22's ending the object is error 0052;
    ''' fields after hour 23 are not read.
    ''' </summary>
    Public Sub ExtractIDFDataDaySchedOther(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpSchedDayOth As clsIDFDayScheduleOther
        Dim j As Long

        tmpSchedDayOth = New clsIDFDayScheduleOther
        tmpSchedDayOth.Name = FindNameInputFW(myArray, Index)
        If EndsInSemicolon(myArray(Index)) = True Then
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedDayOth.Name), "0052")
        Else
            NextValue(Index, myArray)
        End If
        For j = 0 To 23
            If EndsInSemicolon(myArray(Index)) = True Then
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedDayOth.Name), "0052")
            Else
                NextValue(Index, myArray)
            End If
            tmpSchedDayOth.HourValues(j) = CSng(RemovePunctuation(myArray(Index)))
        Next j

        PM.IDF.DaySchedOther.Add(tmpSchedDayOth)
        Exit Sub
hell:
        ErrorBadFile(PM, "0030")

    End Sub

    ''' <summary>
    ''' Like ExtractIDFDataDaySchedOther but three fields after the name are stepped over, so the 24
    ''' values come from fields 4 to 27; every error here is reported as 9999.
    ''' </summary>
    Public Sub ExtractIDFDataDaySchedList(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpSchedDayOth As clsIDFDayScheduleOther
        Dim j As Long

        tmpSchedDayOth = New clsIDFDayScheduleOther
        tmpSchedDayOth.Name = FindNameInputFW(myArray, Index)
        If EndsInSemicolon(myArray(Index)) = True Then
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedDayOth.Name), "9999")
        End If
        NextValue(Index, myArray)
        NextValue(Index, myArray)
        NextValue(Index, myArray)
        For j = 0 To 23
            If EndsInSemicolon(myArray(Index)) = True Then
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedDayOth.Name), "9999")
            Else
                NextValue(Index, myArray)
            End If
            tmpSchedDayOth.HourValues(j) = CSng(RemovePunctuation(myArray(Index)))
        Next j

        PM.IDF.DaySchedOther.Add(tmpSchedDayOth)
        Exit Sub
hell:
        ErrorBadFile(PM, "9999")

    End Sub

    ''' <summary>
    ''' Reads a zone group: zone list name and multiplier; the multiplier must end the object or
    ''' ErrorAndExit reports 0053.
    ''' </summary>
    Public Sub ExtractIDFDataZoneGroup(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpZoneGroup As clsIDFZoneGroup
        tmpZoneGroup = New clsIDFZoneGroup

        Do
            tmpZoneGroup.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpZoneGroup.ZoneListName = FindNameInputBW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            ' CLng rounds a fractional multiplier to a whole number, halves to even; text goes to
            ' the handler with 0031.
            tmpZoneGroup.ZoneListMultiplier = CLng(RemovePunctuation(myArray(Index)))
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsZoneGroup", tmpZoneGroup.Name), "0053")
        Loop

        PM.IDF.ZoneGroups.Add(tmpZoneGroup)
        Exit Sub
hell:
        ErrorBadFile(PM, "0031")

    End Sub

    ''' <summary>
    ''' Reads a zone list with no terminator test: the loop stops only when NextValue returns False,
    ''' so every field up to then is taken as a zone name.
    ''' </summary>
    Public Sub ExtractIDFDataZoneList(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpZoneList As clsIDFZoneList

        tmpZoneList = New clsIDFZoneList
        tmpZoneList.Name = FindNameInputFW(myArray, Index)
        Do
            If NextValue(Index, myArray) = False Then Exit Do
            tmpZoneList.ZoneNames.Add(FindNameInputBW(myArray, Index))
        Loop

        PM.IDF.ZoneLists.Add(tmpZoneList)
        Exit Sub
hell:
        ErrorBadFile(PM, "0032")

    End Sub

    ''' <summary>
    ''' Reads an air gap as a material with IsAirGap set and ThermResist from the field after the
    ''' name. When NextValue returns False the Add and Exit Sub are passed over and execution falls
    ''' into hell, so the material is not stored and 0117 is reported.
    ''' </summary>
    Public Sub CreateAirGapMaterial(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpAirGapMaterial As clsIDFMaterial

        tmpAirGapMaterial = New clsIDFMaterial
        tmpAirGapMaterial.Name = FindNameInputFW(myArray, Index)
        tmpAirGapMaterial.IsAirGap = True
        If NextValue(Index, myArray) = True Then
            tmpAirGapMaterial.ThermResist = CSng(FindNameInputBW(myArray, Index))
            PM.IDF.Materials.Add(tmpAirGapMaterial)
            Exit Sub
        End If
hell:
        ErrorBadFile(PM, "0117")

    End Sub
    ''' <summary>
    ''' Reads a schedule from a file reference: one field after the name is stepped over, then file
    ''' path, column number and rows to skip, then four more fields, plus one above version 9.5,
    ''' before the terminator test. CShort fails on values above 32767 or on text, and the handler
    ''' reports 0109.
    ''' </summary>
    Public Sub ExtractIDFDataFileSched(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpSchedAnn As clsIDFAnnualSchedule

        tmpSchedAnn = New clsIDFAnnualSchedule
        tmpSchedAnn.Identifiers.Add(0) 'to provide at least one Identifier
        tmpSchedAnn.ASType = 3
        Do
            tmpSchedAnn.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            If NextValue(Index, myArray) = False Then Exit Do
            tmpSchedAnn.FilePath = RemovePunctuation(myArray(Index))
            If NextValue(Index, myArray) = False Then Exit Do
            tmpSchedAnn.ColumnNo = CShort(RemovePunctuation(myArray(Index)))
            If NextValue(Index, myArray) = False Then Exit Do
            tmpSchedAnn.SkipRows = CShort(RemovePunctuation(myArray(Index)))
            If (NextValue(Index, myArray) = False) OrElse
                   (NextValue(Index, myArray) = False) OrElse
                   (NextValue(Index, myArray) = False) OrElse
                   (NextValue(Index, myArray) = False) OrElse
                   (PM.IDF.Version > 9.5 AndAlso (NextValue(Index, myArray) = False)) _
                    OrElse (EndsInSemicolon(myArray(Index)) = True) Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedAnn.Name), "0110")
        Loop

        ' A blank path is replaced by the text missing, so FilePath is not empty when the schedule
        ' is added.
        If tmpSchedAnn.FilePath = "" Then tmpSchedAnn.FilePath = "missing"
        PM.IDF.AnnualSchedules.Add(tmpSchedAnn)
        Exit Sub
hell:
        ErrorBadFile(PM, "0109")

    End Sub

    ''' <summary>
    ''' Stands in for a construction whose layers are not read: it builds a one-layer construction
    ''' whose only layer is a newly created no-mass material, adds both to PM.IDF, and logs the
    ''' current field with the construction name.
    ''' </summary>
    Public Sub CreatePlaceholderUGConstruction(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpMaterial As clsIDFMaterial
        Dim tmpConstruction As clsIDFConstruction

        tmpMaterial = New clsIDFMaterial
        tmpConstruction = New clsIDFConstruction
        tmpConstruction.Name = FindNameInputFW(myArray, Index)
        'create placeholder nomass material
        tmpMaterial.HasProperties = False

        tmpMaterial.Name = FmtStr("FMT_PlaceholderMaterialForName", tmpConstruction.Name)

        ' These four values are the same as in CreatePlaceholderMaterial, so both kinds of
        ' placeholder share one thermal description.
        tmpMaterial.ThermResist = 0.05
        tmpMaterial.ThermalAbs = 0.9
        tmpMaterial.SolarAbs = 0.7
        tmpMaterial.VisibleAbs = 1

        tmpConstruction.MaterialName.Add(tmpMaterial.Name)
        PM.IDF.Materials.Add(tmpMaterial)
        PM.IDF.Constructions.Add(tmpConstruction)

        AddCommentToLogFile(PM, FmtStr("FMT_ConstructionCFFactorPlaceholder", RemovePunctuation(myArray(Index)), tmpConstruction.Name))

        Exit Sub
hell:
        ErrorBadFile(PM, "0118")

    End Sub

    ''' <summary>
    ''' Thickness is read from the field after the name only when the name field does not end the
    ''' object; otherwise it keeps the class default.
    ''' </summary>
    Public Sub ExtractIDFDataWindowGasMixture(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        'This does not support gas mixtures, only extracts the thickness of the gas mixture

        On Error GoTo hell

        Dim tmpWindowGas As clsIDFWindowGas
        tmpWindowGas = New clsIDFWindowGas
        tmpWindowGas.Name = FindNameInputFW(myArray, Index)
        If EndsInSemicolon(myArray(Index)) = False Then
            NextValue(Index, myArray)
            tmpWindowGas.Thickness = CSng(RemovePunctuation(myArray(Index)))
        End If
        tmpWindowGas.Gas = "Mixed"

        PM.IDF.WindowGases.Add(tmpWindowGas)
        Exit Sub
hell:
        ErrorBadFile(PM, "0119")

    End Sub

    ''' <summary>
    ''' Reads a construction whose four fields after the name are stepped over; layer names then run
    ''' from the fifth field after the name until one ends the object, as in
    ''' ExtractIDFDataConstruction.
    ''' </summary>
    Public Sub ExtractIDFDataConstructionInternalSource(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpConstruction As clsIDFConstruction
        tmpConstruction = New clsIDFConstruction
        Dim LoopEnded As Boolean = False

        tmpConstruction.Name = FindNameInputFW(myArray, Index)
        NextValue(Index, myArray)
        NextValue(Index, myArray)
        NextValue(Index, myArray)
        NextValue(Index, myArray)
        NextValue(Index, myArray)
        Do Until LoopEnded = True
            tmpConstruction.MaterialName.Add(FindNameInputBW(myArray, Index))
            LoopEnded = EndsInSemicolon(myArray(Index))
            NextValue(Index, myArray)
        Loop

        PM.IDF.Constructions.Add(tmpConstruction)
        Exit Sub
hell:
        ErrorBadFile(PM, "0120")

    End Sub

    ''' <summary>
    ''' Stands in for a glazing construction whose layers are not read: the construction is flagged
    ''' IsGlass and given a single layer named by the LBL_PlaceholderPane text.
    ''' </summary>
    Public Sub CreatePlaceholderGlassConstruction(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpConstruction As clsIDFConstruction
        tmpConstruction = New clsIDFConstruction
        tmpConstruction.Name = FindNameInputFW(myArray, Index)
        tmpConstruction.IsGlass = True
        tmpConstruction.MaterialName.Add(FmtStr("LBL_PlaceholderPane"))

        PM.IDF.Constructions.Add(tmpConstruction)

        ' Index - 1 is the field before the name, which is logged together with the construction
        ' name.
        AddCommentToLogFile(PM, FmtStr("FMT_UnsupportedGlassConstrPlaceholder", RemovePunctuation(myArray(Index - 1)), tmpConstruction.Name))

        Exit Sub
hell:
        ErrorBadFile(PM, "0126")

    End Sub

    ''' <summary>
    ''' Creates a no-mass material under the object's own name with fixed placeholder values and
    ''' logs the field before the name, so constructions referring to that name still find a
    ''' material.
    ''' </summary>
    Public Sub CreatePlaceholderMaterial(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpMaterial As clsIDFMaterial

        tmpMaterial = New clsIDFMaterial
        tmpMaterial.Name = FindNameInputFW(myArray, Index)
        tmpMaterial.OurDescription = FmtStr("LBL_PlaceholderMaterial")
        tmpMaterial.HasProperties = False
        tmpMaterial.ThermResist = 0.05
        tmpMaterial.ThermalAbs = 0.9
        tmpMaterial.SolarAbs = 0.7
        tmpMaterial.VisibleAbs = 1

        PM.IDF.Materials.Add(tmpMaterial)

        AddCommentToLogFile(PM, FmtStr("FMT_UnsupportedMaterialPlaceholder", RemovePunctuation(myArray(Index - 1)), tmpMaterial.Name))

        Exit Sub
hell:
        ErrorBadFile(PM, "0127")
    End Sub

    ''' <summary>
    ''' Reads a constant schedule: the value comes from the second field after the name and fills
    ''' all 8760 hourly items, 365 days of 24 hours. If fields run out first, tmpSingle stays 0 and
    ''' a schedule of zeros is stored.
    ''' </summary>
    Public Sub ExtractIDFDataConstantSched(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpSchedAnn As clsIDFAnnualSchedule
        Dim tmpSingle As Single = 0

        tmpSchedAnn = New clsIDFAnnualSchedule
        Do
            tmpSchedAnn.Name = FindNameInputFW(myArray, Index)
            If (NextValue(Index, myArray) = False) _
                OrElse (NextValue(Index, myArray) = False) Then Exit Do
            tmpSingle = CSng(RemovePunctuation(myArray(Index)))
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSchedule", tmpSchedAnn.Name), "0138")
        Loop

        ' Index is reused as the hour counter because parsing is finished by this point.
        For Index = 0 To 8759
            tmpSchedAnn.Item(Index) = tmpSingle
        Next Index
        tmpSchedAnn.AllValuesIdentical = True
        tmpSchedAnn.MaxValue = tmpSingle

        tmpSchedAnn.Identifiers.Add(0) 'to provide at least one Identifier
        tmpSchedAnn.ASType = 4
        PM.IDF.AnnualSchedules.Add(tmpSchedAnn)
        Exit Sub
hell:
        ErrorBadFile(PM, "0128")
    End Sub

    Public Sub ExtractIDFDataBlind(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        'note we don't actually do anything with the blind and glass constructions that refer to it.

        On Error GoTo hell
        ' Only the name is recorded, in PM.IDF.BlindNames; its other fields are not read.
        PM.IDF.BlindNames.Add(FindNameInputFW(myArray, Index))
        Exit Sub
hell:
        ErrorBadFile(PM, "0130")

    End Sub

    ''' <summary>
    ''' Reads a simple glazing system: U-value, solar heat gain coefficient and an optional visible
    ''' transmittance, which keeps the class default when blank. The last read field must end the
    ''' object or ErrorAndExit reports 0150.
    ''' </summary>
    Public Sub ExtractIDFDataSimpleGlazingSystem(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpSimpleGSystem As clsIDFSimpleGlazingSystem
        tmpSimpleGSystem = New clsIDFSimpleGlazingSystem
        Do
            tmpSimpleGSystem.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpSimpleGSystem.UValue = CSng(RemovePunctuation(myArray(Index)))
            If NextValue(Index, myArray) = False Then Exit Do
            tmpSimpleGSystem.SHGC = CSng(RemovePunctuation(myArray(Index)))
            If NextValue(Index, myArray) = False Then Exit Do
            If RemovePunctuation(myArray(Index)) <> "" Then
                tmpSimpleGSystem.VisTrans = CSng(RemovePunctuation(myArray(Index)))
            End If
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSimpleGlazingSystem", tmpSimpleGSystem.Name), "0150")
        Loop

        PM.IDF.SimpleGlazingSystems.Add(tmpSimpleGSystem)
        Exit Sub
hell:
        ErrorBadFile(PM, "0149")

    End Sub

    ''' <summary>
    ''' Reads a space: name, zone name, three stepped-over fields and the space type from the fifth
    ''' field after the name; that field must end the object or ErrorAndExit reports 0172.
    ''' </summary>
    Public Sub ExtractIDFDataSpace(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpSpace As clsIDFSpace

        tmpSpace = New clsIDFSpace
        Do
            tmpSpace.Name = FindNameInputFW(myArray, Index)
            If NextValue(Index, myArray) = False Then Exit Do
            tmpSpace.ZoneName = FindNameInputFW(myArray, Index)
            If (NextValue(Index, myArray) = False) OrElse (NextValue(Index, myArray) = False) OrElse (NextValue(Index, myArray) = False) OrElse (NextValue(Index, myArray) = False) Then Exit Do
            tmpSpace.SpaceType = FindNameInputFW(myArray, Index) '"" is allowed for this property
            If EndsInSemicolon(myArray(Index)) = True Then Exit Do
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedNoPropsSpace", tmpSpace.Name), "0172")
        Loop

        PM.IDF.Spaces.Add(tmpSpace)
        Exit Sub
hell:
        ErrorBadFile(PM, "0173")

    End Sub

    ''' <summary>
    ''' Reads a space list the same way ExtractIDFDataZoneList reads zones: every field until
    ''' NextValue returns False becomes a space name.
    ''' </summary>
    Public Sub ExtractIDFDataSpaceList(ByVal PM As clsProjectManager, ByVal Index As Long, ByVal myArray() As String)

        On Error GoTo hell

        Dim tmpSpaceList As clsIDFSpaceList

        tmpSpaceList = New clsIDFSpaceList
        tmpSpaceList.Name = FindNameInputFW(myArray, Index)
        Do
            If NextValue(Index, myArray) = False Then Exit Do
            tmpSpaceList.SpaceNames.Add(FindNameInputBW(myArray, Index))
        Loop

        PM.IDF.SpaceLists.Add(tmpSpaceList)
        Exit Sub
hell:
        ErrorBadFile(PM, "0174")

    End Sub

End Module
