' Builds a complete IDF building-model text from the project's PM.IDF collections and writes it in
' one piece to PM.IDFPath. The text grows in three nested strings: S2 holds one object, S1
' collects the objects of one class under its banner comment, and S receives each finished S1 in a
' fixed class order. Objects refer to each other only by name: constructions name materials,
' surfaces name constructions and zones, and the per-zone HVAC objects use names built from the
' zone name. The order of the sections matters only for readability; the names must match exactly.
' After each numbered stage a shared counter advances a progress value and DoEvents lets the
' window repaint while the long build runs.
Imports EDSL.Controls.TasVersion

Partial Module modLoadTBD

	''' <summary>
	''' PM supplies the model in PM.IDF, the output path in PM.IDFPath, and the progress display
	''' used by ProgStageValue and ProgRefresh. csvPath is copied as-is into the File Name field of
	''' every Schedule:File object. Any existing file at PM.IDFPath is overwritten, and nothing is
	''' written until the whole text has been built.
	''' </summary>
	Public Sub OutputIDF(ByVal PM As clsProjectManager, ByVal csvPath As String)
        ' S accumulates the whole document. S1 and S2 are reused by every section. Each section
        ' restarts S1 by assigning its banner, not by appending to it, so text from the previous
        ' section can't leak in.
        Dim S As String, S1 As String, S2 As String
		Dim NoAirGap As Boolean
		' CleanUp is reused by the construction, zone list, infiltration, lights, people and
		' equipment sections as a "nothing qualifies" flag. Each of these sections sets it to
		' True, clears it on the first qualifying item, and leaves out the whole class, banner
		' included, when it stays True.
		Dim CleanUp As Boolean

        ' NoOfStages is the divisor for the progress percentage. Because "/" in Visual Basic
        ' divides as Double, the first stage gives 100 * (1 / 20) = 5 and not 0. Twenty increments
        ' follow below, so the value reaches 100 after the electric equipment stage. The run
        ' period, HVAC sections and file write then run without further progress updates.
        Dim NoOfStages As Integer = 20
        Dim NoOfStagesComplete As Integer = 0

        S = ""
		S1 = ""
		S2 = ""
		CleanUp = False

		' The progress display is reset to 0 and repainted before any string work starts, so it
		' doesn't show the value from a previous export.
		ProgStageValue(PM, 0)
		ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        ' Lines that begin with "!" are comments in IDF text. The version string comes from the
        ' imported TasVersion module.
        S = "! EDSL Tas v" & TasVersionString & vbCrLf

        S = S & "! Website: www.vendor.example" & vbCrLf
        S = S & "! Email: support@vendor.example" & vbCrLf & vbCrLf
        ' The Building name is the output file name without its folder or extension, so a path
        ' ending in Model.idf gives Model. The convergence, terrain, solar distribution and warmup
        ' values are the same for every export.
        S = S & "Version,22.2;" & vbCrLf & vbCrLf
        S = S & "Building," & vbCrLf
        S = S & System.IO.Path.GetFileNameWithoutExtension(PM.IDFPath) & ",	!- Name" & vbCrLf
        S = S & "0,	!- North Axis {deg}" & vbCrLf
        S = S & "Suburbs,	!- Terrain" & vbCrLf
        S = S & "0.04,	!- Loads Convergence Tolerance Value" & vbCrLf
        S = S & "0.4,	!- Temperature Convergence Tolerance Value {deltaC}" & vbCrLf
        S = S & "FullExterior,	!- Solar Distribution" & vbCrLf
        S = S & "25,	!- Maximum Number of Warmup Days" & vbCrLf
        S = S & "6;	!- Minimum Number of Warmup Days" & vbCrLf & vbCrLf

        ' These geometry rules tell the reader how to read every vertex list written later for
        ' building and fenestration surfaces. Those loops emit vertices in reverse of their stored
        ' order, so the two must be changed together. The World coordinate system goes with the
        ' zero zone origins written in the Zone section.
        S = S & "GlobalGeometryRules," & vbCrLf
        S = S & "UpperLeftCorner,	!- Starting Vertex Position" & vbCrLf
        S = S & "Counterclockwise,	!- Vertex Entry Direction" & vbCrLf
        S = S & "World,	!- Coordinate System" & vbCrLf
        S = S & "World,	!- Daylighting Reference Point Coordinate System" & vbCrLf
        S = S & "World;	!- Rectangular Surface Coordinate System" & vbCrLf & vbCrLf

        ' The five limit objects are referenced by name. "Fraction" is used by the Always On
        ' schedule and "Control Type" by Yearly Thermostat. Annual and compact schedules name
        ' their limits through their own ScheduleTypeLimits or SchedTypeLimits text. Renaming any
        ' of them here breaks those references.
        S = S & vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: SCHEDULETYPELIMITS ===========" & vbCrLf & vbCrLf
        S = S & "ScheduleTypeLimits," & vbCrLf
        S = S & "Any Number;	!- Name" & vbCrLf & vbCrLf

        S = S & "ScheduleTypeLimits," & vbCrLf
        S = S & "Fraction,	!- Name" & vbCrLf
        S = S & "0.0,	!- Lower Limit Value" & vbCrLf
        S = S & "1.0,	!- Upper Limit Value" & vbCrLf
        S = S & "CONTINUOUS;	!- Numeric Type" & vbCrLf & vbCrLf

        S = S & "ScheduleTypeLimits," & vbCrLf
        S = S & "Temperature,	!- Name" & vbCrLf
        S = S & "-50,	!- Lower Limit Value" & vbCrLf
        S = S & "150,	!- Upper Limit Value" & vbCrLf
        S = S & "CONTINUOUS;	!- Numeric Type" & vbCrLf & vbCrLf

        S = S & "ScheduleTypeLimits," & vbCrLf
        S = S & "RelativeHumidity,	!- Name" & vbCrLf
        S = S & "0,	!- Lower Limit Value" & vbCrLf
        S = S & "100,	!- Upper Limit Value" & vbCrLf
        S = S & "CONTINUOUS;	!- Numeric Type" & vbCrLf & vbCrLf

        S = S & "ScheduleTypeLimits," & vbCrLf
        S = S & "Control Type,	!- Name" & vbCrLf
        S = S & "0,	!- Lower Limit Value" & vbCrLf
        S = S & "4,	!- Upper Limit Value" & vbCrLf
        S = S & "DISCRETE;	!- Numeric Type" & vbCrLf & vbCrLf

        '=================
        'Write Material
        '=================
        Dim WriteIRTMaterial As Boolean = False
        ' WriteIRTMaterial, declared just above, is set inside this loop. The
        ' Material:InfraredTransparent block below reads it after the loop, so that block has to
        ' stay after this one.
        If PM.IDF.Materials.Count > 0 Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: MATERIAL ===========" & vbCrLf & vbCrLf
            For Each M As clsIDFMaterial In PM.IDF.Materials
                ' Air gaps are left out of the Material class because they are written later as
                ' Material:AirGap with only a thermal resistance. They must not appear in both
                ' classes.
                If M.IsAirGap = True Then
                    'This should be done below for WindowMaterial:AirGap
                    Continue For
                End If

                ' Infrared-transparent materials get no object of their own. Finding any one of
                ' them only sets the flag, and the single shared object is written after this
                ' section.
                If M.IsIRT = True Then
                    WriteIRTMaterial = True
                    Continue For
                End If

                ' Fields are positional, so the order of these lines must match the Material field
                ' order. Only the last field ends with ";", which closes the object. Roughness is
                ' always MediumSmooth, whatever the source material.
                S2 = "Material," & vbCrLf
                S2 = S2 & M.Name & ",	!- Name" & vbCrLf
                S2 = S2 & "MediumSmooth,	!- Roughness" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(M.Thickness) & ",	!- Thickness {m}" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(M.Conductivity) & ",	!- Conductivity {W/m-K}" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(M.Density) & ",	!- Density {kg/m3}" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(M.SpecificHeat) & ",	!- Specific Heat {J/kg-K}" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(M.ThermalAbs) & ",	!- Thermal Absorptance" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(M.SolarAbs) & ",	!- Solar Absorptance" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(M.VisibleAbs) & ";	!- Visible Absorptance" & vbCrLf & vbCrLf

                S1 = S1 & S2

            Next
            S = S & S1
        End If


        'Write IRT Material
        If WriteIRTMaterial = True Then
            ' Exactly one object, named IRTMaterial, is written however many materials carry
            ' IsIRT. For example, three such materials still produce one object.
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: MATERIAL:INFRAREDTRANSPARENT ===========" & vbCrLf & vbCrLf
            S2 = "Material:InfraredTransparent," & vbCrLf
            S2 = S2 & "IRTMaterial;	!- Name" & vbCrLf & vbCrLf
            S1 = S1 & S2
            S = S & S1
        End If

        ' The same four-line progress step follows every stage below. For example, after this
        ' second increment the display shows 100 * (2 / 20) = 10.
        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'Write Material:AirGap
        '=================
        NoAirGap = True
        ' This pre-scan stops at the first air gap. It decides whether the Material:AirGap banner
        ' is written at all, so a model without air gaps gets no empty class section.
        For Each M As clsIDFMaterial In PM.IDF.Materials
            If M.IsAirGap = True Then
                NoAirGap = False
                Exit For
            End If
        Next

        If NoAirGap = False Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: MATERIAL:AIRGAP ===========" & vbCrLf & vbCrLf
            For Each M As clsIDFMaterial In PM.IDF.Materials
                If M.IsAirGap = True Then
                    ' An air gap object carries only its name and M.ThermResist. Thickness,
                    ' conductivity and the other material values are not used here.
                    S2 = "Material:AirGap," & vbCrLf
                    S2 = S2 & M.Name & ",	!- Name" & vbCrLf
                    S2 = S2 & CorrectDecimalSeparator(M.ThermResist) & ";	!- Thermal Resistance {m2-K/W}" & vbCrLf & vbCrLf

                    S1 = S1 & S2
                End If
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'Write WindowMaterial:Glazing
        '=================
        If PM.IDF.Panes.Count > 0 Then
            ' Every pane is written with Optical Data Type SpectralAverage and an empty spectral
            ' data set name. Infrared transmittance is fixed at 0.0, and the other optical values
            ' come from the pane.
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: WINDOWMATERIAL:GLAZING ===========" & vbCrLf & vbCrLf
            For Each aPane As clsIDFPane In PM.IDF.Panes
                S2 = "WindowMaterial:Glazing," & vbCrLf
                S2 = S2 & aPane.Name & ",	!- Name" & vbCrLf
                S2 = S2 & "SpectralAverage,	!- Optical Data Type" & vbCrLf
                S2 = S2 & ",	!- Window Glass Spectral Data Set Name" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(aPane.Thickness) & ",	!- Thickness {m}" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(aPane.SolarTrans) & ",	!- Solar Transmittance at Normal Incidence" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(aPane.FrontSolarRefl) & ",	!- Front Side Solar Reflectance at Normal Incidence" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(aPane.BackSolarRefl) & ",	!- Back Side Solar Reflectance at Normal Incidence" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(aPane.VisTrans) & ",	!- Visible Transmittance at Normal Incidence" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(aPane.FrontVisRefl) & ",	!- Front Side Visible Reflectance at Normal Incidence" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(aPane.BackVisRefl) & ",	!- Back Side Visible Reflectance at Normal Incidence" & vbCrLf
                S2 = S2 & "0.0,	!- Infrared Transmittance at Normal Incidence" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(aPane.FrontIREmiss) & ",	!- Front Side Infrared Hemispherical Emissivity" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(aPane.BackIREmiss) & ",	!- Back Side Infrared Hemispherical Emissivity" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(aPane.Conductivity) & ";	!- Conductivity {W/m-K}" & vbCrLf & vbCrLf

                S1 = S1 & S2
            Next

            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'Write WindowMaterial:Gas
        '=================
        If PM.IDF.WindowGases.Count > 0 Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: WINDOWMATERIAL:GAS ===========" & vbCrLf & vbCrLf
            ' The gas type is always Air. Only the name and thickness come from each
            ' clsIDFWindowGas entry.
            For Each G As clsIDFWindowGas In PM.IDF.WindowGases
                S2 = "WindowMaterial:Gas," & vbCrLf
                S2 = S2 & G.Name & ",	!- Name" & vbCrLf
                S2 = S2 & "Air,	!- Gas Type" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(G.Thickness) & ";	!- Thickness {m}" & vbCrLf & vbCrLf

                S1 = S1 & S2
            Next

            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'Write Construction
        '=================
        CleanUp = True
        ' The construction section is written only if at least one construction has IsUsed set.
        ' This pre-scan looks only at IsUsed; the name test further down is not part of it.
        For Each CN As clsIDFConstruction In PM.IDF.Constructions
            If CN.IsUsed = True Then
                CleanUp = False
                Exit For
            End If
        Next

        If CleanUp = False Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: CONSTRUCTION ===========" & vbCrLf & vbCrLf
            For Each CN As clsIDFConstruction In PM.IDF.Constructions

                ' A construction whose name contains the text FmtStr returns for
                ' "FMT_ReverseOrder" is written even when IsUsed is False. Any other unused
                ' construction is skipped.
                If CN.Name.Contains(FmtStr("FMT_ReverseOrder", "")) = False Then
                    If CN.IsUsed = False Then
                        Continue For
                    End If
                End If

                S2 = "Construction," & vbCrLf
                S2 = S2 & CN.Name & ",	!- Name" & vbCrLf
                ' Layers are written from the last entry of MaterialName to the first, so the last
                ' stored material becomes the outside layer. For example, with [A, B, C] the
                ' output is C "Outside Layer", then B "Layer 2", then A; "Layer 3", where the ";"
                ' ends the object.
                For Iter As Long = CN.MaterialName.Count - 1 To 0 Step -1
                    If Iter = 0 Then
                        S2 = S2 & CN.MaterialName(Iter) & ";	"
                    Else
                        S2 = S2 & CN.MaterialName(Iter) & ",	"
                    End If

                    ' The label follows the write position, not the list index. The first line
                    ' written is always "Outside Layer", and each later one is numbered Count -
                    ' Iter.
                    If Iter = CN.MaterialName.Count - 1 Then
                        S2 = S2 & "!- Outside Layer"
                    Else
                        ' "&" binds more loosely than "-", so Count - Iter is evaluated first.
                        ' With Count 3 and Iter 1 this appends "Layer 2" and not the text "Layer
                        ' 3" followed by "- 1".
                        S2 = S2 & "!- Layer " & CN.MaterialName.Count - Iter
                    End If

                    S2 = S2 & vbCrLf
                Next
                S2 = S2 & vbCrLf
                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'Write ZONES
        '=================
        S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: ZONE ===========" & vbCrLf & vbCrLf
        ' Every zone is written, and the banner is written even when Zones is empty. The origin
        ' and relative north are fixed at zero, so surface vertices are read directly as world
        ' coordinates. Ceiling height is left to autocalculate, while Volume and Area come from
        ' the model.
        For Each aZone As clsIDFZone In PM.IDF.Zones
            S2 = "Zone," & vbCrLf
            S2 = S2 & aZone.Name & ",	!- Name" & vbCrLf
            S2 = S2 & "0.0000,	!- Direction of Relative North {deg}" & vbCrLf
            S2 = S2 & "0.0000,	!- X Origin {m}" & vbCrLf
            S2 = S2 & "0.0000,	!- Y Origin {m}" & vbCrLf
            S2 = S2 & "0.0000,	!- Z Origin {m}" & vbCrLf
            S2 = S2 & "1,	!- Type" & vbCrLf
            S2 = S2 & "1.0000,	!- Multiplier" & vbCrLf
            S2 = S2 & "autocalculate,	!- Ceiling Height {m}" & vbCrLf
            S2 = S2 & CorrectDecimalSeparator(aZone.Volume) & ",	!- Volume {m3}" & vbCrLf
            S2 = S2 & CorrectDecimalSeparator(aZone.Area) & ",	!- Floor Area {m2}" & vbCrLf
            S2 = S2 & ",	!- Zone Inside Convection Algorithm" & vbCrLf
            S2 = S2 & ",	!- Zone Outside Convection Algorithm" & vbCrLf
            S2 = S2 & "Yes;	!- Part of Total Floor Area" & vbCrLf & vbCrLf

            S1 = S1 & S2
        Next
        S = S & S1

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'Zone Lists
        '=================
        CleanUp = True
        ' A zone list takes part only when it names more than one zone. For example, lists holding
        ' 1, 3 and 2 zone names produce two ZoneList objects. If no list has more than one name,
        ' the whole section is omitted.
        For Each aZoneList As clsIDFZoneList In PM.IDF.ZoneLists
            If aZoneList.ZoneNames.Count > 1 Then
                CleanUp = False
                Exit For
            End If
        Next

        If CleanUp = False Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: ZONELIST ===========" & vbCrLf & vbCrLf
            For Each aZoneList As clsIDFZoneList In PM.IDF.ZoneLists
                If aZoneList.ZoneNames.Count = 1 Then Continue For

                S2 = "ZoneList," & vbCrLf
                S2 = S2 & aZoneList.Name & ",	!- Name" & vbCrLf
                ' Zone names are numbered from 1 in stored order. Only the last name ends with
                ' ";", so the field count always matches ZoneNames.Count.
                For Iter As Long = 0 To aZoneList.ZoneNames.Count - 1
                    If Iter = aZoneList.ZoneNames.Count - 1 Then
                        S2 = S2 & aZoneList.ZoneNames(Iter) & ";	!- Zone " & Iter + 1 & " Name" & vbCrLf
                    Else
                        S2 = S2 & aZoneList.ZoneNames(Iter) & ",	!- Zone " & Iter + 1 & " Name" & vbCrLf
                    End If
                Next

                S2 = S2 & vbCrLf
                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'BUILDING SURFACES
        '=================
        S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: BUILDINGSURFACE:DETAILED ===========" & vbCrLf & vbCrLf
        ' A surface whose VH reports fewer than three vertices can't form a polygon, so it is
        ' skipped. No object is written for it, and nothing written elsewhere here is changed.
        For Each aSurface As clsIDFSurface In PM.IDF.Surfaces
            'Don't print a surface if it is 'gone'
            If aSurface.VH.NumVerts < 3 Then Continue For

            S2 = "BuildingSurface:Detailed," & vbCrLf
            S2 = S2 & aSurface.Name & ",	!- Name" & vbCrLf
            ' EnumToStringST and EnumToStringOBC turn the stored surface type and boundary
            ' condition into their IDF keywords. The zone, construction and boundary object names
            ' are copied as stored and must match the names written in the other sections.
            S2 = S2 & EnumToStringST(PM, aSurface.SurfaceType) & ",	!- Surface Type" & vbCrLf
            S2 = S2 & aSurface.ConstructionName & ",	!- Construction Name" & vbCrLf
            S2 = S2 & aSurface.ParentZoneName & ",	!- Zone Name" & vbCrLf
            S2 = S2 & ",	!- Space Name" & vbCrLf
            S2 = S2 & EnumToStringOBC(PM, aSurface.OBoundaryCondition) & ",	!- Outside Boundary Condition" & vbCrLf
            S2 = S2 & aSurface.OBoundCondObjName & ",	!- Outside Boundary Condition Object" & vbCrLf

            ' Only a boundary condition value of 3 gets SunExposed and WindExposed. Every other
            ' value, including adjacent-surface or ground cases, gets NoSun and NoWind.
            If aSurface.OBoundaryCondition = 3 Then
                S2 = S2 & "SunExposed,	!- Sun Exposure" & vbCrLf
                S2 = S2 & "WindExposed,	!- Wind Exposure" & vbCrLf
            Else
                S2 = S2 & "NoSun,	!- Sun Exposure" & vbCrLf
                S2 = S2 & "NoWind,	!- Wind Exposure" & vbCrLf
            End If

            S2 = S2 & "AutoCalculate,	!- View Factor to Ground" & vbCrLf
            ' The declared vertex count and the loop below both come from noVertices(), so the
            ' count field always equals the number of coordinate lines written.
            S2 = S2 & CStr(aSurface.noVertices()) & ",	!- Number of Vertices" & vbCrLf

            ' Vertices are emitted in reverse of their stored order and relabelled from 1. With
            ' four stored vertices, index 3 is written as Vertex 1 and index 0 as Vertex 4. Only
            ' index 0 ends with ";", which closes the object.
            For Iter As Long = aSurface.noVertices() - 1 To 0 Step -1

                If Iter = 0 Then
                    S2 = S2 & CorrectDecimalSeparator(aSurface.VH(Iter, 0)) & "," & CorrectDecimalSeparator(aSurface.VH(Iter, 1)) & "," & CorrectDecimalSeparator(aSurface.VH(Iter, 2)) & ";	!- X,Y,Z ==> Vertex " & aSurface.noVertices() - Iter & " {m}" & vbCrLf
                Else
                    S2 = S2 & CorrectDecimalSeparator(aSurface.VH(Iter, 0)) & "," & CorrectDecimalSeparator(aSurface.VH(Iter, 1)) & "," & CorrectDecimalSeparator(aSurface.VH(Iter, 2)) & ",	!- X,Y,Z ==> Vertex " & aSurface.noVertices() - Iter & " {m}" & vbCrLf
                End If
            Next
            S2 = S2 & vbCrLf
            S1 = S1 & S2
        Next
        S = S & S1

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        ' Only the frame values come from each clsIDFFrame. The divider fields stay blank apart
        ' from the DividedLite type, and both edge-to-centre conductance ratios are fixed at 1.
        If PM.IDF.Frames.Count > 0 Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: WINDOWPROPERTY:FRAMEANDDIVIDER ===========" & vbCrLf & vbCrLf
            For Each F As clsIDFFrame In PM.IDF.Frames
                S2 = "WindowProperty:FrameAndDivider," & vbCrLf
                S2 = S2 & F.Name & ",	!- Name" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(F.FrameWidth) & ",	!- Frame Width {m}" & vbCrLf
                S2 = S2 & ",	!- Frame Outside Projection {m}" & vbCrLf
                S2 = S2 & ",	!- Frame Inside Projection {m}" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(F.FrameConductance) & ",	!- Frame Conductance {W/m2-K}" & vbCrLf
                S2 = S2 & "1,	!- Ratio of Frame-Edge Glass Conductance to Center-Of-Glass Conductance" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(F.FrameSolarAbs) & ",	!- Frame Solar Absorptance" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(F.FrameVisibleAbs) & ",	!- Frame Visible Absorptance" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(F.FrameEmissivity) & ",	!- Frame Thermal Hemispherical Emissivity" & vbCrLf
                S2 = S2 & "DividedLite,	!- Divider Type" & vbCrLf
                S2 = S2 & ",	!- Divider Width {m}" & vbCrLf
                S2 = S2 & ",	!- Number of Horizontal Dividers" & vbCrLf
                S2 = S2 & ",	!- Number of Vertical Dividers" & vbCrLf
                S2 = S2 & ",	!- Divider Outside Projection {m}" & vbCrLf
                S2 = S2 & ",	!- Divider Inside Projection {m}" & vbCrLf
                S2 = S2 & ",	!- Divider Conductance {W/m2-K}" & vbCrLf
                S2 = S2 & "1,	!- Ratio of Divider-Edge Glass Conductance to Center-Of-Glass Conductance" & vbCrLf
                S2 = S2 & ",	!- Divider Solar Absorptance" & vbCrLf
                S2 = S2 & ",	!- Divider Visible Absorptance" & vbCrLf
                S2 = S2 & ";	!- Divider Thermal Hemispherical Emissivity" & vbCrLf & vbCrLf

                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()


        '=================
        'Write FENESTRATION SURFACES
        '=================
        If PM.IDF.FenestrationSurfaces.Count > 0 Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: FENESTRATIONSURFACE:DETAILED ===========" & vbCrLf & vbCrLf
            ' Fenestration surfaces whose IsTheReverseSide is True are skipped, so each opening is
            ' written only once, from its front-facing polygon.
            For Each aFene As clsIDFFenestrationSurface In PM.IDF.FenestrationSurfaces


                'Only write out the front facing polygon
                If aFene.IsTheReverseSide = True Then
                    Continue For
                End If

                S2 = "FenestrationSurface:Detailed," & vbCrLf
                S2 = S2 & aFene.Name & ",	!- Name" & vbCrLf
                S2 = S2 & "Window,	!- Surface Type" & vbCrLf
                S2 = S2 & aFene.ConstructionName & ",	!- Construction Name" & vbCrLf
                ' BuildingSurfaceName ties the window to a BuildingSurface:Detailed object written
                ' above. FrameAndDividerName may name a WindowProperty:FrameAndDivider object from
                ' the section before. Both links are by exact name.
                S2 = S2 & aFene.BuildingSurfaceName & ",	!- Building Surface Name" & vbCrLf
                S2 = S2 & ",	!- Outside Boundary Condition Object" & vbCrLf
                S2 = S2 & "AutoCalculate,	!- View Factor to Ground" & vbCrLf
                S2 = S2 & aFene.FrameAndDividerName & ",	!- Frame and Divider Name" & vbCrLf
                S2 = S2 & "1.0,	!- Multiplier" & vbCrLf
                S2 = S2 & CStr(aFene.noVertices()) & ",	!- Number of Vertices" & vbCrLf
                ' Window vertices come from PaVH and are reversed in the same way as the building
                ' surface vertices, so both follow the one GlobalGeometryRules declaration.
                For Iter As Long = aFene.noVertices() - 1 To 0 Step -1
                    If Iter = 0 Then
                        S2 = S2 & CorrectDecimalSeparator(aFene.PaVH(Iter, 0)) & "," & CorrectDecimalSeparator(aFene.PaVH(Iter, 1)) & "," & CorrectDecimalSeparator(aFene.PaVH(Iter, 2)) & ";	!- X,Y,Z ==> Vertex " & aFene.noVertices() - Iter & " {m}" & vbCrLf
                    Else
                        S2 = S2 & CorrectDecimalSeparator(aFene.PaVH(Iter, 0)) & "," & CorrectDecimalSeparator(aFene.PaVH(Iter, 1)) & "," & CorrectDecimalSeparator(aFene.PaVH(Iter, 2)) & ",	!- X,Y,Z ==> Vertex " & aFene.noVertices() - Iter & " {m}" & vbCrLf
                    End If
                Next
                S2 = S2 & vbCrLf
                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        ' Each internal mass is written with only its construction, zone and surface area. The
        ' Space Name field is left blank.
        If PM.IDF.InternalMasses.Count > 0 Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: INTERNALMASS ===========" & vbCrLf & vbCrLf
            For Each IM As clsIDFInternalMass In PM.IDF.InternalMasses
                S2 = "InternalMass," & vbCrLf
                S2 = S2 & IM.Name & ",	!- Name" & vbCrLf
                S2 = S2 & IM.ConstructionName & ",	!- Construction Name" & vbCrLf
                S2 = S2 & IM.ZoneName & ",	!- Zone Name" & vbCrLf
                S2 = S2 & ",	!- Space Name" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(IM.SurfaceArea) & ";	!- Surface Area {m2}" & vbCrLf & vbCrLf
                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'Annual Schedules 
        '=================
        If PM.IDF.AnnualSchedules.Count > 0 Then
            ' All annual schedules read from the same csvPath and differ only in column. Count is
            ' local to this section and starts at 0, so the first schedule gets column 1.
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: SCHEDULE:FILE ===========" & vbCrLf & vbCrLf
            Dim Count As Long = 0
            For Each A As clsIDFAnnualSchedule In PM.IDF.AnnualSchedules
                Count = Count + 1
                S2 = "Schedule:File," & vbCrLf
                S2 = S2 & A.Name & ",	!- Name" & vbCrLf
                S2 = S2 & A.ScheduleTypeLimits & ",	!- Schedule Type Limits Name" & vbCrLf
                S2 = S2 & csvPath & ",	!- File Name" & vbCrLf
                ' The column number is the schedule's 1-based position in AnnualSchedules. The
                ' third schedule reads column 3, so the CSV columns must be written in the same
                ' order as this collection.
                S2 = S2 & CStr(Count) & ",	!- Column Number" & vbCrLf
                ' One header row is skipped and 8760 hourly values are read, which is one value
                ' for every hour of a 365-day year.
                S2 = S2 & "1,	!- Rows to Skip at Top" & vbCrLf
                S2 = S2 & "8760,	!- Number of Hours of Data" & vbCrLf
                S2 = S2 & "Comma;	!- Column Separator" & vbCrLf & vbCrLf
                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()


        '=================
        'Always On Schedule 
        '=================
        S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: SCHEDULE:COMPACT ===========" & vbCrLf & vbCrLf
        ' These two compact schedules are always written, even when there are no EXP compact
        ' schedules, because this S1 is appended at the end of the block whether or not the If
        ' below runs. Always On holds 1 under the Fraction limits, and Yearly Thermostat holds 4
        ' under the Control Type limits declared at the top.
        S1 = S1 & "Schedule:Compact," & vbCrLf
        S1 = S1 & "Always On,	!- Name" & vbCrLf
        S1 = S1 & "Fraction,	!- Schedule Type Limits Name" & vbCrLf
        S1 = S1 & "Through: 12/31,	!- Field 1" & vbCrLf
        S1 = S1 & "For: AllDays,	!- Field 2" & vbCrLf
        S1 = S1 & "Until: 24:00, 1;	!- Field 3" & vbCrLf & vbCrLf

        S1 = S1 & "Schedule:Compact," & vbCrLf
        S1 = S1 & "Yearly Thermostat,	!- Name" & vbCrLf
        S1 = S1 & "Control Type,	!- Schedule Type Limits Name" & vbCrLf
        S1 = S1 & "Through: 12/31,	!- Field 1" & vbCrLf
        S1 = S1 & "For: AllDays,	!- Field 2" & vbCrLf
        S1 = S1 & "Until: 24:00, 4;	!- Field 3" & vbCrLf & vbCrLf

        If PM.IDF.EXPCompactSchedules.Count > 0 Then
            Dim C As clsEXPCompactSchedule
            For Each C In PM.IDF.EXPCompactSchedules
                ' Entries with IgnoreMe set produce no object at all.
                If C.IgnoreMe = True Then Continue For
                ' An empty type-limits name only triggers a debug message. The schedule is still
                ' written, with that field left blank.
                If C.SchedTypeLimits = "" Then
                    DBGMSG(PM, "NO SCHED TYPE LIMIT!")
                End If
                S2 = "Schedule:Compact," & vbCrLf
                S2 = S2 & C.Name & ",	!- Name" & vbCrLf
                S2 = S2 & C.SchedTypeLimits & ",	!- Schedule Type Limits Name" & vbCrLf

                ' Num counts the fields of the object being built, starting again at 1 for each
                ' schedule, so the "Field n" labels are numbered continuously across all of its
                ' periods.
                Dim Num As Long = 1

                ' Each period writes a Through line, a For: AllDays line and its Until lines. With
                ' two periods holding two and one Until entries, the fields run Through 1, For 2,
                ' Until 3, Until 4, Through 5, For 6, and Until 7 ends with ";".
                For Iter As Long = 0 To C.Length - 1
                    S2 = S2 & "Through: " & C.Through(Iter) & ",	!- Field " & CStr(Num) & vbCrLf
                    Num = Num + 1
                    S2 = S2 & "For: AllDays,	!- Field " & CStr(Num) & vbCrLf
                    Num = Num + 1

                    For Iter2 As Long = 0 To C.SubLength(Iter) - 1
                        ' Only the last Until of the last period ends the object, with ";" and a
                        ' blank line. Num isn't advanced after it because no field follows.
                        If Iter = C.Length - 1 And Iter2 = C.SubLength(Iter) - 1 Then
                            S2 = S2 & "Until: " & C.HourInfo(Iter).Hour(Iter2) & "," & CorrectDecimalSeparator(C.HourInfo(Iter).HrValue(Iter2)) & ";	!- Field " & CStr(Num) & vbCrLf & vbCrLf
                        Else
                            S2 = S2 & "Until: " & C.HourInfo(Iter).Hour(Iter2) & "," & CorrectDecimalSeparator(C.HourInfo(Iter).HrValue(Iter2)) & ",	!- Field " & CStr(Num) & vbCrLf
                            Num = Num + 1
                        End If
                    Next
                Next
                S1 = S1 & S2
            Next
        End If
        S = S & S1

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'THERMOSTATSETPOINT:DUALSETPOINT 
        '=================
        If PM.IDF.ThermSetpoints.Count > 0 Then
            ' Each dual setpoint names its heating and cooling schedules. These are resolved by
            ' name against the compact and file schedules written above.
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: THERMOSTATSETPOINT:DUALSETPOINT ===========" & vbCrLf & vbCrLf
            For Each therm As clsIDFThermSetpoint In PM.IDF.ThermSetpoints
                S2 = "ThermostatSetpoint:DualSetpoint," & vbCrLf
                S2 = S2 & therm.Name & ",	!- Name" & vbCrLf
                S2 = S2 & therm.HeatSetpointSchedName & ",	!- Heating Setpoint Temperature Schedule" & vbCrLf
                S2 = S2 & therm.CoolSetpointSchedName & ";	!- Cooling Setpoint Temperature Schedule" & vbCrLf & vbCrLf
                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '==============================
        'WRITE ZONECONTROL:THERMOSTAT
        '==============================
        If PM.IDF.ThermostatZCs.Count > 0 Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: ZONECONTROL:THERMOSTAT ===========" & vbCrLf & vbCrLf
            For Each TZC As clsIDFThermostatZC In PM.IDF.ThermostatZCs

                S2 = "ZoneControl:Thermostat," & vbCrLf
                S2 = S2 & TZC.Name & ",	!- Name" & vbCrLf
                S2 = S2 & TZC.ZoneName & ",	!- Zone or ZoneList Name" & vbCrLf
                S2 = S2 & TZC.ControlTypeSchedName & ",!- Control Type Schedule Name" & vbCrLf
                S2 = S2 & "ThermostatSetpoint:DualSetpoint,!- Control 1 Object Type" & vbCrLf
                ' Only the first entry of ControlName is written, always as a
                ' ThermostatSetpoint:DualSetpoint control, so any further entries in that list are
                ' not exported.
                S2 = S2 & TZC.ControlName(0) & ";!- Control 1 Name" & vbCrLf & vbCrLf
                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '==============================
        'WRITE ZONECONTROL:HUMIDISTAT
        '==============================
        If PM.IDF.Humidistats.Count > 0 Then
            ' A humidistat is written for every entry, with no filtering. Its lower and upper
            ' limit schedule names fill the humidifying and dehumidifying setpoint fields.
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: ZONECONTROL:HUMIDISTAT ===========" & vbCrLf & vbCrLf
            For Each HD As clsIDFHumidistat In PM.IDF.Humidistats

                S2 = "ZoneControl:Humidistat," & vbCrLf
                S2 = S2 & HD.Name & ",	!- Name" & vbCrLf
                S2 = S2 & HD.ZoneName & ",	!- Zone Name" & vbCrLf
                S2 = S2 & HD.LowerLimSchedName & ",	!- Humidifying Relative Humidity Setpoint Schedule Name" & vbCrLf
                S2 = S2 & HD.UpperLimSchedName & ";	!- Dehumidifying Relative Humidity Setpoint Schedule Name" & vbCrLf & vbCrLf
                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '==============================
        'WRITE ZONEINFILTRATION Air Changes
        '==============================
        CleanUp = True
        ' The infiltration section appears only if some object has a positive air change rate.
        ' Objects with exactly zero are then skipped one by one, so a zero-rate infiltration
        ' produces no object.
        For Each Infil As clsIDFInfiltration In PM.IDF.Infiltrations
            If Infil.AirChangesPerHour > 0 Then
                CleanUp = False
                Exit For
            End If
        Next

        If CleanUp = False Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: ZONEINFILTRATION ===========" & vbCrLf & vbCrLf
            For Each Infil As clsIDFInfiltration In PM.IDF.Infiltrations
                If Infil.AirChangesPerHour = 0 Then Continue For
                S2 = "ZoneInfiltration:DesignFlowRate," & vbCrLf
                S2 = S2 & Infil.Name & ",	!- Name" & vbCrLf
                S2 = S2 & Infil.ZoneName & ",	!- Zone or ZoneList Name" & vbCrLf
                S2 = S2 & Infil.SchedName & ",	!- Schedule Name" & vbCrLf
                ' The rate method is fixed to AirChanges/Hour, so only the Air Changes per Hour
                ' field carries a value. The other flow fields and all four coefficient fields
                ' stay blank.
                S2 = S2 & "AirChanges/Hour,!- Design Flow Rate Calculation Method" & vbCrLf
                S2 = S2 & ",	!- Design Flow Rate {m3/s}" & vbCrLf
                S2 = S2 & ",	!- Flow per Zone Floor Area {m3/s-m2}" & vbCrLf
                S2 = S2 & ",	!- Flow per Exterior Surface Area {m3/s-m2}" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(Infil.AirChangesPerHour) & ",	!- Air Changes per Hour" & vbCrLf

                S2 = S2 & ",	!- Constant Term Coefficient" & vbCrLf
                S2 = S2 & ",	!- Temperature Term Coefficient" & vbCrLf
                S2 = S2 & ",	!- Velocity Term Coefficient" & vbCrLf
                S2 = S2 & ";	!- Velocity Squared Term Coefficient" & vbCrLf & vbCrLf
                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'WRITE LIGHTS
        '=================
        CleanUp = True
        ' Lights follow the same rule as infiltration: the section needs at least one positive
        ' WattsPerFloorArea, and entries equal to zero are left out.
        For Each L As clsIDFLights In PM.IDF.Lights
            If L.WattsPerFloorArea > 0 Then
                CleanUp = False
                Exit For
            End If
        Next

        If CleanUp = False Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: LIGHTS ===========" & vbCrLf & vbCrLf
            For Each L As clsIDFLights In PM.IDF.Lights
                If L.WattsPerFloorArea = 0 Then Continue For
                S2 = "Lights," & vbCrLf
                S2 = S2 & L.Name & ",	!- Name" & vbCrLf
                S2 = S2 & L.ZoneName & ",	!- Zone or ZoneList Name" & vbCrLf
                S2 = S2 & L.SchedName & ",	!- Schedule Name" & vbCrLf
                S2 = S2 & "Watts/Area,!- Design Level Calculation Method" & vbCrLf
                S2 = S2 & ",	!- Lighting Level {W}" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(L.WattsPerFloorArea) & ",	!- Watts per Zone Floor Area {W/m2}" & vbCrLf
                S2 = S2 & ",	!- Watts per Person {W/person}" & vbCrLf
                ' The return air fraction 0, the visible fraction 0.2 and the replaceable fraction
                ' 1.0 are fixed for every lights object. Only the power density and the radiant
                ' fraction come from the model.
                S2 = S2 & "0,	!- Return Air Fraction" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(L.FractionRadiant) & ",	!- Fraction Radiant" & vbCrLf
                S2 = S2 & "0.2,	!- Fraction Visible" & vbCrLf
                S2 = S2 & "1.0,	!- Fraction Replaceable" & vbCrLf
                S2 = S2 & "General,	!- End-Use Subcategory" & vbCrLf
                S2 = S2 & "No;	!- Return Air Fraction Calculated from Plenum Temperature" & vbCrLf & vbCrLf

                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'WRITE PEOPLE
        '=================
        CleanUp = True
        ' People are filtered on FloorAreaPerPerson in the same way. Because the calculation
        ' method is Area/Person, this value is the one that sets occupancy, and the two other
        ' count fields stay blank.
        For Each L As clsIDFPeople In PM.IDF.People
            If L.FloorAreaPerPerson > 0 Then
                CleanUp = False
                Exit For
            End If
        Next

        If CleanUp = False Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: PEOPLE ===========" & vbCrLf & vbCrLf
            For Each P As clsIDFPeople In PM.IDF.People
                If P.FloorAreaPerPerson = 0 Then Continue For
                S2 = "People," & vbCrLf
                S2 = S2 & P.Name & ",	!- Name" & vbCrLf
                S2 = S2 & P.ZoneName & ",	!- Zone or ZoneList Name" & vbCrLf
                S2 = S2 & P.NOPSchedName & ",	!- Number of People Schedule Name" & vbCrLf
                S2 = S2 & "Area/Person,	!- Number of People Calculation Method" & vbCrLf
                S2 = S2 & ",	!- Number of People" & vbCrLf
                S2 = S2 & ",	!- People per Zone Floor Area {person/m2}" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(P.FloorAreaPerPerson) & ",	!- Zone Floor Area per Person {m2/person}" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(P.FractionRadiant) & ",	!- Fraction Radiant" & vbCrLf
                ' A SensHeatFraction of exactly -1 is written as AUTOCALCULATE. Any other value is
                ' written as a number.
                If P.SensHeatFraction = -1 Then
                    S2 = S2 & "AUTOCALCULATE,	!- Sensible Heat Fraction" & vbCrLf
                Else
                    S2 = S2 & CorrectDecimalSeparator(P.SensHeatFraction) & ",	!- Sensible Heat Fraction" & vbCrLf
                End If
                S2 = S2 & P.ActLevelSchedName & ",	!- Activity Level Schedule Name" & vbCrLf
                S2 = S2 & ",	!- Carbon Dioxide Generation Rate {m3/s-W}" & vbCrLf
                S2 = S2 & "No,	!- Enable ASHRAE 55 Comfort Warnings" & vbCrLf
                S2 = S2 & "ZoneAveraged,	!- Mean Radiant Temperature Calculation Type" & vbCrLf
                S2 = S2 & ",	!- Surface Name/Angle Factor List Name" & vbCrLf
                S2 = S2 & ",	!- Work Efficiency Schedule Name" & vbCrLf
                S2 = S2 & ",	!- Clothing Insulation Calculation Method" & vbCrLf
                S2 = S2 & ",	!- Clothing Insulation Calculation Method Schedule Name" & vbCrLf
                S2 = S2 & ";	!- Clothing Insulation Schedule Name" & vbCrLf & vbCrLf
                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'WRITE ELECTRIC EQUIPMENT
        '=================
        CleanUp = True
        ' Electric equipment is filtered on WattsPerFloorArea like lights. Each object written has
        ' Fraction Lost fixed at zero and the General end-use subcategory.
        For Each L As clsIDFEquipment In PM.IDF.Equipments
            If L.WattsPerFloorArea > 0 Then
                CleanUp = False
                Exit For
            End If
        Next

        If CleanUp = False Then
            S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: ELECTRICEQUIPMENT ===========" & vbCrLf & vbCrLf
            For Each eq As clsIDFEquipment In PM.IDF.Equipments
                If eq.WattsPerFloorArea = 0 Then Continue For
                S2 = "ElectricEquipment," & vbCrLf
                S2 = S2 & eq.Name & ",	!- Name" & vbCrLf
                S2 = S2 & eq.ZoneName & ",	!- Zone or ZoneList Name" & vbCrLf
                S2 = S2 & eq.SchedName & ",	!- Schedule Name" & vbCrLf
                S2 = S2 & "Watts/Area,	!- Design Level Calculation Method" & vbCrLf
                S2 = S2 & ",	!- Design Level {W}" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(eq.WattsPerFloorArea) & ",	!- Watts per Zone Floor Area {W/m2}" & vbCrLf
                S2 = S2 & ",	!- Watts per Person {W/person}" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(eq.FractionLatent) & ",	!- Fraction Latent" & vbCrLf
                S2 = S2 & CorrectDecimalSeparator(eq.FractionRadiant) & ",	!- Fraction Radiant" & vbCrLf
                S2 = S2 & "0.0000,	!- Fraction Lost" & vbCrLf
                S2 = S2 & "General;	!- End-Use Subcategory" & vbCrLf & vbCrLf
                S1 = S1 & S2
            Next
            S = S & S1
        End If

        NoOfStagesComplete = NoOfStagesComplete + 1
        ProgStageValue(PM, 100 * (NoOfStagesComplete / NoOfStages))
        ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

        '=================
        'RUN PERIOD 
        '=================
        S1 = vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: RUNPERIOD ===========" & vbCrLf & vbCrLf
        S1 = S1 & "RunPeriod," & vbCrLf
        S1 = S1 & "Default Run Period,	!- Name" & vbCrLf
        S1 = S1 & "1,	!- Begin Month" & vbCrLf
        S1 = S1 & "1,	!- Begin Day of Month" & vbCrLf
        S1 = S1 & CopyrightYear & ",	!- Begin Year" & vbCrLf
        S1 = S1 & "12,	!- End Month" & vbCrLf
        S1 = S1 & "31,	!- End Day of Month" & vbCrLf
        S1 = S1 & CopyrightYear & ",	!- End Year" & vbCrLf
        S1 = S1 & "Monday,	!- Day of Week for Start Day" & vbCrLf
        S1 = S1 & "Yes,	!- Use Weather File Holidays and Special Days" & vbCrLf
        S1 = S1 & "Yes,	!- Use Weather File Daylight Saving Period" & vbCrLf
        S1 = S1 & "No,	!- Apply Weekend Holiday Rule" & vbCrLf
        S1 = S1 & "Yes,	!- Use Weather File Rain Indicators" & vbCrLf
        S1 = S1 & "Yes,	!- Use Weather File Snow Indicators" & vbCrLf
        S1 = S1 & "No,	!- Treat Weather as Actual" & vbCrLf
        S1 = S1 & "Hour24;	!- First Hour Interpolation Starting Values" & vbCrLf & vbCrLf & vbCrLf

        S1 = S1 & "!-   ===========  ALL OBJECTS IN CLASS: SIMULATIONCONTROL ===========" & vbCrLf & vbCrLf

        ' Every sizing run is switched off, and only the weather file run period is simulated. The
        ' ideal loads systems below therefore rely on autosize and NoLimit instead of a sizing
        ' pass.
        S1 = S1 & "SimulationControl," & vbCrLf
        S1 = S1 & "No,	!- Do Zone Sizing Calculation" & vbCrLf
        S1 = S1 & "No,	!- Do System Sizing Calculation" & vbCrLf
        S1 = S1 & "No,	!- Do Plant Sizing Calculation" & vbCrLf
        S1 = S1 & "No,	!- Run Simulation for Sizing Periods" & vbCrLf
        S1 = S1 & "Yes,	!- Run Simulation for Weather File Run Periods" & vbCrLf
        S1 = S1 & "No,	!- Do HVAC Sizing Simulation for Sizing Periods" & vbCrLf
        S1 = S1 & "1;	!- Maximum Number of HVAC Sizing Simulation Passes" & vbCrLf & vbCrLf & vbCrLf

        S1 = S1 & "!-   ===========  ALL OBJECTS IN CLASS: SITE:GROUNDTEMPERATURE:BUILDINGSURFACE ===========" & vbCrLf & vbCrLf
        S1 = S1 & "Site:GroundTemperature:BuildingSurface"
        ' The single GroundTemperature value fills all twelve fields, so a value of 18 gives
        ' "Site:GroundTemperature:BuildingSurface,18,…,18;" with twelve entries. The whole object
        ' sits on one line.
        For iter As Integer = 0 To 11
            S1 = S1 & "," & CorrectDecimalSeparator(PM.IDF.GroundTemperature)
        Next
        S1 = S1 & ";" & vbCrLf & vbCrLf & vbCrLf

        S1 = S1 & "!-   ===========  ALL OBJECTS IN CLASS: ZONEHVAC:EQUIPMENTCOLLECTIONS ===========" & vbCrLf & vbCrLf

        ' Three loops over Zones write connected objects whose names are built from the zone name.
        ' A zone named Office gets "Office EquipmentList", "Office IdealLoads", "Office
        ' SupplyAirNode", "Office ZoneAirNode" and "Office ZoneReturnAirNode". The suffixes must
        ' stay identical in all three loops, or the references between the objects break.
        For Each aZone As clsIDFZone In PM.IDF.Zones
            S2 = "ZoneHVAC:EquipmentConnections," & vbCrLf
            S2 = S2 & aZone.Name & ",	!- Zone Name" & vbCrLf
            S2 = S2 & aZone.Name & " EquipmentList,	!- Zone Conditioning Equipment List Name" & vbCrLf
            S2 = S2 & aZone.Name & " SupplyAirNode,	!- Zone Air Inlet Node or NodeList Name" & vbCrLf
            S2 = S2 & ",	!- Zone Air Exhaust Node or NodeList Name" & vbCrLf
            S2 = S2 & aZone.Name & " ZoneAirNode,	!- Zone Air Node Name" & vbCrLf
            S2 = S2 & aZone.Name & " ZoneReturnAirNode;	!- Zone Return Air Node Name" & vbCrLf & vbCrLf
            S1 = S1 & S2
        Next

        S1 = S1 & vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: ZONEHVAC:EQUIPMENTLIST ===========" & vbCrLf & vbCrLf

        For Each aZone As clsIDFZone In PM.IDF.Zones
            ' Each equipment list holds one ideal loads system, named with the zone's "
            ' IdealLoads" suffix. It has cooling and heating sequence 1.
            S2 = "ZoneHVAC:EquipmentList," & vbCrLf
            S2 = S2 & aZone.Name & " EquipmentList,	!- Name" & vbCrLf
            S2 = S2 & ",	!- Load Distribution Scheme" & vbCrLf
            S2 = S2 & "ZoneHVAC:IdealLoadsAirSystem,	!- Zone Equipment 1 Object Type" & vbCrLf
            S2 = S2 & aZone.Name & " IdealLoads,	!- Zone Equipment 1 Name" & vbCrLf
            S2 = S2 & "1,	!- Zone Equipment 1 Cooling Sequence" & vbCrLf
            S2 = S2 & "1;	!- Zone Equipment 1 Heating or No-Load Sequence" & vbCrLf & vbCrLf
            S1 = S1 & S2
        Next

        S1 = S1 & vbCrLf & "!-   ===========  ALL OBJECTS IN CLASS: ZONEHVAC:IDEALLOADSAIRSYSTEM ===========" & vbCrLf & vbCrLf

        ' Each ideal loads system uses the zone's supply node from the connections object above.
        ' It has fixed supply temperature and humidity-ratio limits, NoLimit capacities and
        ' autosized flow rates. No outdoor air or heat recovery is set.
        For Each aZone As clsIDFZone In PM.IDF.Zones
            S2 = "ZoneHVAC:IdealLoadsAirSystem," & vbCrLf
            S2 = S2 & aZone.Name & " IdealLoads,	!- Name" & vbCrLf
            S2 = S2 & ",	!- Availability Schedule Name" & vbCrLf
            S2 = S2 & aZone.Name & " SupplyAirNode,	!- Zone Supply Air Node Name" & vbCrLf
            S2 = S2 & ",	!- Zone Exhaust Air Node Name" & vbCrLf
            S2 = S2 & ",	!- System Inlet Air Node Name" & vbCrLf
            S2 = S2 & "50,	!- Maximum Heating Supply Air Temperature {C}" & vbCrLf
            S2 = S2 & "13,	!- Minimum Cooling Supply Air Temperature {C}" & vbCrLf
            S2 = S2 & "0.015,	!- Maximum Heating Supply Air Humidity Ratio {kgWater/kgDryAir}" & vbCrLf
            S2 = S2 & "0.009,	!- Minimum Cooling Supply Air Humidity Ratio {kgWater/kgDryAir}" & vbCrLf
            S2 = S2 & "NoLimit,	!- Heating Limit" & vbCrLf
            S2 = S2 & "autosize,	!- Maximum Heating Air Flow Rate {m3/s}" & vbCrLf
            S2 = S2 & ",	!- Maximum Sensible Heating Capacity {W}" & vbCrLf
            S2 = S2 & "NoLimit,	!- Cooling Limit" & vbCrLf
            S2 = S2 & "autosize,	!- Maximum Cooling Air Flow Rate {m3/s}" & vbCrLf
            S2 = S2 & ",	!- Maximum Sensible Cooling Capacity {W}" & vbCrLf
            S2 = S2 & ",	!- Heating Availability Schedule Name" & vbCrLf
            S2 = S2 & ",	!- Cooling Availability Schedule Name" & vbCrLf
            S2 = S2 & "ConstantSupplyHumidityRatio,	!- Dehumidification Control Type" & vbCrLf
            S2 = S2 & ",	!- Cooling Sensible Heat Ratio {dimensionless}" & vbCrLf
            S2 = S2 & "ConstantSupplyHumidityRatio,	!- Humidification Control Type" & vbCrLf
            S2 = S2 & ",	!- Design Specification Outdoor Air Object Name" & vbCrLf
            S2 = S2 & ",	!- Outdoor Air Inlet Node Name" & vbCrLf
            S2 = S2 & ",	!- Demand Controlled Ventilation Type" & vbCrLf
            S2 = S2 & ",	!- Outdoor Air Economizer Type" & vbCrLf
            S2 = S2 & ",	!- Heat Recovery Type" & vbCrLf
            S2 = S2 & ",	!- Sensible Heat Recovery Effectiveness {dimensionless}" & vbCrLf
            S2 = S2 & ";	!- Latent Heat Recovery Effectiveness {dimensionless}" & vbCrLf & vbCrLf
            S1 = S1 & S2
        Next

        ' This appends the run period, simulation control, ground temperature and all per-zone
        ' HVAC text. After this line S holds the complete document.
        S = S & S1

        '=================
        'Write File
        '================
        Dim sFilePath As String
        ' The output goes to the same path that gave the Building object its name, so both always
        ' refer to the same file.
        sFilePath = PM.IDFPath

        ' Passing False for append replaces any existing file instead of adding to it. The text is
        ' written with the platform's default encoding, and the Using block closes the writer so
        ' the whole string is flushed to disk before the Sub returns.
        Using SW As New IO.StreamWriter(sFilePath, False, System.Text.Encoding.Default)
            SW.Write(S)
        End Using


    End Sub

End Module
