' Summarises the building's envelope thermal data and derives zone-level solar and lighting
' figures for compliance reporting. CalcWeightedUValue walks every building element of every
' source set. For each category it accumulates area, area-weighted U-value sums and extreme
' values, then passes the collection to UpdateBRUKLCheck2, which writes formatted strings into
' Project.BRUKLData.Check2. CalcSolarVars scans one TBD zone's surfaces for exposed roof area,
' internal blinds and vertical extent, and turns them into a solar limit using the weather-file
' lookup table. The other helpers give management factors from Check2 settings, a capped notional
' parasitic power, per-element U-values read from TBD constructions, and summed zone-surface
' areas.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports TPDx

Partial Public Class Building
    Implements IXmlSerialise

#Region "Properties"


    ''' <summary>
    ''' Returns one WeightedUValueObj per category, always in the same ten-entry order. Walls,
    ''' floors and roofs use each element directly. Glazing and door categories pair "-pane"
    ''' elements with a matching "-frame" in the same source set, so the min/max describe the
    ''' combined opening. Totals still add every element's own area and U·A. On an exception the
    ''' collection built so far is returned, and the error is either shown or reported through bgw.
    ''' </summary>
    Public Function CalcWeightedUValue(Optional bgw As BackgroundWorker = Nothing) As Collection(Of HelperClasses.WeightedUValueObj)
        ' Stage code sent with ReportProgress when an exception is caught: 2007 while computing,
        ' 2008 once the Check2 update has started.
        Dim msgLine As Integer = 2007
        Dim result As New Collection(Of HelperClasses.WeightedUValueObj)
        Dim wallData As HelperClasses.WeightedUValueObj
        Dim floorData As HelperClasses.WeightedUValueObj
        Dim roofData As HelperClasses.WeightedUValueObj
        Dim windowData As HelperClasses.WeightedUValueObj
        Dim ped_doorData As HelperClasses.WeightedUValueObj
        Dim veh_doorData As HelperClasses.WeightedUValueObj
        Dim hue_doorData As HelperClasses.WeightedUValueObj
        Dim AllBEData As HelperClasses.WeightedUValueObj
        Dim s6FlatRoofData As HelperClasses.WeightedUValueObj
        Dim s6PitchedRoofData As HelperClasses.WeightedUValueObj
        Try
            ' Runs before any element is read, so the scan below sees the UValue values as they
            ' stand after this call.
            UpdateBEUValues(bgw)

            ' Every category starts with a placeholder object so the result always has all
            ' entries, even when the project has no elements of that kind.
            wallData = New HelperClasses.WeightedUValueObj("No walls in project", Functions.WeightedUValueObjType.Wall)
            floorData = New HelperClasses.WeightedUValueObj("No floors in project", Functions.WeightedUValueObjType.Floor)
            roofData = New HelperClasses.WeightedUValueObj("No roofs in project", Functions.WeightedUValueObjType.Roof)
            windowData = New HelperClasses.WeightedUValueObj("No windows or rooflights in project", Functions.WeightedUValueObjType.Windows)
            ped_doorData = New HelperClasses.WeightedUValueObj("No personal doors in project", Functions.WeightedUValueObjType.PedestrianDoors)
            veh_doorData = New HelperClasses.WeightedUValueObj("No vehicle doors in project", Functions.WeightedUValueObjType.VehicleAccessDoors)
            hue_doorData = New HelperClasses.WeightedUValueObj("No high usage entrance doors in project", Functions.WeightedUValueObjType.HighUsageEntranceDoors)
            AllBEData = New HelperClasses.WeightedUValueObj("NA", Functions.WeightedUValueObjType.AllElements)
            s6FlatRoofData = New HelperClasses.WeightedUValueObj("No flat roof in project", Functions.WeightedUValueObjType.S6FlatRoof)
            s6PitchedRoofData = New HelperClasses.WeightedUValueObj("No pitched roof in project", Functions.WeightedUValueObjType.S6PitchedRoof)

            ' UpdateBRUKLCheck2 looks entries up by Type, not position, but callers reading the
            ' collection by index depend on this order.
            result.Add(wallData)
            result.Add(floorData)
            result.Add(roofData)
            result.Add(windowData)
            result.Add(ped_doorData)
            result.Add(veh_doorData)
            result.Add(hue_doorData)
            result.Add(AllBEData)
            result.Add(s6FlatRoofData)
            result.Add(s6PitchedRoofData)

            ' Elements are grouped by BEType; types not listed in the Select Case contribute
            ' nothing to any category or to the all-elements total.
            For Each ss As SourceSet In SourceSets
                For Each be As BuildingElement In ss.BuildingElements
                    Select Case be.BEType

                        Case BuildingElementType.ExternalWalls
                            ' Strict comparison, so when two elements share the highest U-value
                            ' the first one met keeps its name as MaxSurfName.
                            If wallData.MaxUValue < be.UValue Then
                                wallData.MaxUValue = be.UValue
                                wallData.MaxSurfName = be.Name
                            End If

                            ' A MinUValue of 0 is treated as "not set yet", so the first element
                            ' always claims the minimum and later ones replace it only if lower.
                            If wallData.MinUValue > be.UValue OrElse wallData.MinUValue = 0 Then
                                wallData.MinUValue = be.UValue
                                wallData.MinSurfName = be.Name
                            End If
                            ' Running area-weighted mean: walls of U 0.3 over 10 m² and U 0.2 over
                            ' 30 m² give (3 + 6) / 40 = 0.225, recomputed after each element.
                            wallData.TotalArea += be.Area
                            wallData.TotalWeightedUValue += be.UValue * be.Area
                            wallData.WeightedUValue = wallData.TotalWeightedUValue / wallData.TotalArea

                        Case BuildingElementType.ExposedAndGroundFloors
                            If floorData.MaxUValue < be.UValue Then
                                floorData.MaxUValue = be.UValue
                                floorData.MaxSurfName = be.Name
                            End If

                            If floorData.MinUValue > be.UValue OrElse floorData.MinUValue = 0 Then
                                floorData.MinUValue = be.UValue
                                floorData.MinSurfName = be.Name
                            End If
                            floorData.TotalArea += be.Area
                            floorData.TotalWeightedUValue += be.UValue * be.Area
                            floorData.WeightedUValue = floorData.TotalWeightedUValue / floorData.TotalArea

                        Case BuildingElementType.Roof
                            If roofData.MaxUValue < be.UValue Then
                                roofData.MaxUValue = be.UValue
                                roofData.MaxSurfName = be.Name
                            End If

                            If roofData.MinUValue > be.UValue OrElse roofData.MinUValue = 0 Then
                                roofData.MinUValue = be.UValue
                                roofData.MinSurfName = be.Name
                            End If
                            roofData.TotalArea += be.Area
                            roofData.TotalWeightedUValue += be.UValue * be.Area
                            roofData.WeightedUValue = roofData.TotalWeightedUValue / roofData.TotalArea

                        ' Curtain walling, windows, rooflights and roof windows all share one
                        ' category. Names decide how each element feeds the min/max: paired panes,
                        ' frames and plain elements are each handled differently.
                        Case BuildingElementType.CurtainWalling, BuildingElementType.Windows, BuildingElementType.Rooflights, BuildingElementType.RoofWindows

                            ' Pane elements only; frames and elements named exactly "Null" are
                            ' left out of the min/max here and in the plain-element test below.
                            If be.Name <> "Null" And Right(be.Name, 6) <> "-frame" And Right(be.Name, 5) = "-pane" Then


                                ' Strips the five-character "-pane" suffix, e.g. "W1-pane" becomes
                                ' "W1", which is used both to find the frame and as the reported
                                ' surface name.
                                Dim panesurf As String = Left(be.Name, be.Name.Length - 5)
                                Dim frameExists As Boolean = False

                                ' Only the current source set is searched, and the first frame
                                ' whose name matches ends the search.
                                For Each IntFrameBe As BuildingElement In ss.BuildingElements
                                    If IntFrameBe.Name = panesurf & "-frame" Then
                                        frameExists = True
                                        Dim frameBE As BuildingElement = IntFrameBe
                                        Dim combArea As Double = be.Area + IntFrameBe.Area
                                        ' Area-weighted U of pane plus frame: pane U 1.4 over 2 m²
                                        ' with frame U 2.0 over 0.5 m² gives (2.8 + 1.0) / 2.5 =
                                        ' 1.52.
                                        Dim combU As Double = (be.UValue * be.Area + frameBE.UValue * IntFrameBe.Area) / combArea
                                        If windowData.MaxUValue < combU Then
                                            windowData.MaxUValue = combU
                                            windowData.MaxSurfName = panesurf
                                        End If

                                        If windowData.MinUValue > combU OrElse windowData.MinUValue = 0 Then
                                            windowData.MinUValue = combU
                                            windowData.MinSurfName = panesurf
                                        End If
                                        Exit For
                                    End If
                                Next

                                ' A pane without a frame counts with its own U-value, still
                                ' reported under the suffix-free name.
                                If Not frameExists Then
                                    If windowData.MaxUValue < be.UValue Then
                                        windowData.MaxUValue = be.UValue
                                        windowData.MaxSurfName = panesurf
                                    End If

                                    If windowData.MinUValue > be.UValue OrElse windowData.MinUValue = 0 Then
                                        windowData.MinUValue = be.UValue
                                        windowData.MinSurfName = panesurf
                                    End If
                                End If
                            End If


                            ' Glazing not named in the pane/frame pattern is compared by its own
                            ' U-value and full name.
                            If be.Name <> "Null" And Right(be.Name, 6) <> "-frame" And Right(be.Name, 5) <> "-pane" Then
                                If windowData.MaxUValue < be.UValue Then
                                    windowData.MaxUValue = be.UValue
                                    windowData.MaxSurfName = be.Name
                                End If

                                If windowData.MinUValue > be.UValue OrElse windowData.MinUValue = 0 Then
                                    windowData.MinUValue = be.UValue
                                    windowData.MinSurfName = be.Name
                                End If
                            End If

                            ' Runs for every element in the category, including frames and "Null",
                            ' so the weighted average counts pane and frame separately rather than
                            ' through the combined value used for min/max.
                            windowData.TotalArea += be.Area
                            windowData.TotalWeightedUValue += be.UValue * be.Area
                            windowData.WeightedUValue = windowData.TotalWeightedUValue / windowData.TotalArea

                        ' Same pane/frame pairing and totals as the glazing case, applied to
                        ' pedestrian doors.
                        Case BuildingElementType.PedestrianDoors

                            If be.Name <> "Null" And Right(be.Name, 6) <> "-frame" And Right(be.Name, 5) = "-pane" Then


                                Dim panesurf As String = Left(be.Name, Len(be.Name) - 5)
                                Dim frameExists As Boolean = False

                                For Each IntFrameBe As BuildingElement In ss.BuildingElements
                                    If IntFrameBe.Name = panesurf & "-frame" Then
                                        frameExists = True
                                        Dim frameBE As BuildingElement = IntFrameBe
                                        Dim combArea As Double = be.Area + frameBE.Area
                                        Dim combU As Double = (be.UValue * be.Area + frameBE.UValue * frameBE.Area) / combArea
                                        If ped_doorData.MaxUValue < combU Then
                                            ped_doorData.MaxUValue = combU
                                            ped_doorData.MaxSurfName = panesurf
                                        End If

                                        If ped_doorData.MinUValue > combU OrElse ped_doorData.MinUValue = 0 Then
                                            ped_doorData.MinUValue = combU
                                            ped_doorData.MinSurfName = panesurf
                                        End If
                                        Exit For
                                    End If
                                Next

                                If Not frameExists Then
                                    If ped_doorData.MaxUValue < be.UValue Then
                                        ped_doorData.MaxUValue = be.UValue
                                        ped_doorData.MaxSurfName = panesurf
                                    End If

                                    If ped_doorData.MinUValue > be.UValue OrElse ped_doorData.MinUValue = 0 Then
                                        ped_doorData.MinUValue = be.UValue
                                        ped_doorData.MinSurfName = panesurf
                                    End If
                                End If
                            End If


                            If be.Name <> "Null" And Right(be.Name, 6) <> "-frame" And Right(be.Name, 5) <> "-pane" Then
                                If ped_doorData.MaxUValue < be.UValue Then
                                    ped_doorData.MaxUValue = be.UValue
                                    ped_doorData.MaxSurfName = be.Name
                                End If

                                If ped_doorData.MinUValue > be.UValue OrElse ped_doorData.MinUValue = 0 Then
                                    ped_doorData.MinUValue = be.UValue
                                    ped_doorData.MinSurfName = be.Name
                                End If
                            End If

                            ' Door totals, like glazing totals, include frames and panes as
                            ' separate elements.
                            ped_doorData.TotalArea += be.Area
                            ped_doorData.TotalWeightedUValue += be.UValue * be.Area
                            ped_doorData.WeightedUValue = ped_doorData.TotalWeightedUValue / ped_doorData.TotalArea
                        ' Same pairing logic again, for vehicle access doors.
                        Case BuildingElementType.VehicleAccessDoors

                            If be.Name <> "Null" And Right(be.Name, 6) <> "-frame" And Right(be.Name, 5) = "-pane" Then


                                Dim panesurf As String = Left(be.Name, Len(be.Name) - 5)
                                Dim frameExists As Boolean = False

                                For Each IntFrameBe As BuildingElement In ss.BuildingElements
                                    If IntFrameBe.Name = panesurf & "-frame" Then
                                        frameExists = True
                                        Dim frameBE As BuildingElement = IntFrameBe
                                        Dim combArea As Double = be.Area + frameBE.Area
                                        Dim combU As Double = (be.UValue * be.Area + frameBE.UValue * frameBE.Area) / combArea
                                        If veh_doorData.MaxUValue < combU Then
                                            veh_doorData.MaxUValue = combU
                                            veh_doorData.MaxSurfName = panesurf
                                        End If

                                        If veh_doorData.MinUValue > combU OrElse veh_doorData.MinUValue = 0 Then
                                            veh_doorData.MinUValue = combU
                                            veh_doorData.MinSurfName = panesurf
                                        End If
                                        Exit For
                                    End If
                                Next

                                If Not frameExists Then
                                    If veh_doorData.MaxUValue < be.UValue Then
                                        veh_doorData.MaxUValue = be.UValue
                                        veh_doorData.MaxSurfName = panesurf
                                    End If

                                    If veh_doorData.MinUValue > be.UValue OrElse veh_doorData.MinUValue = 0 Then
                                        veh_doorData.MinUValue = be.UValue
                                        veh_doorData.MinSurfName = panesurf
                                    End If
                                End If
                            End If


                            If be.Name <> "Null" And Right(be.Name, 6) <> "-frame" And Right(be.Name, 5) <> "-pane" Then
                                If veh_doorData.MaxUValue < be.UValue Then
                                    veh_doorData.MaxUValue = be.UValue
                                    veh_doorData.MaxSurfName = be.Name
                                End If

                                If veh_doorData.MinUValue > be.UValue OrElse veh_doorData.MinUValue = 0 Then
                                    veh_doorData.MinUValue = be.UValue
                                    veh_doorData.MinSurfName = be.Name
                                End If
                            End If

                            veh_doorData.TotalArea += be.Area
                            veh_doorData.TotalWeightedUValue += be.UValue * be.Area
                            veh_doorData.WeightedUValue = veh_doorData.TotalWeightedUValue / veh_doorData.TotalArea

                        ' Same pairing logic again, for high usage entrance doors.
                        Case BuildingElementType.HighUsageEntranceDoors

                            If be.Name <> "Null" And Right(be.Name, 6) <> "-frame" And Right(be.Name, 5) = "-pane" Then


                                Dim panesurf As String = Left(be.Name, Len(be.Name) - 5)
                                Dim frameExists As Boolean = False

                                For Each IntFrameBe As BuildingElement In ss.BuildingElements
                                    If IntFrameBe.Name = panesurf & "-frame" Then
                                        frameExists = True
                                        Dim frameBE As BuildingElement = IntFrameBe
                                        Dim combArea As Double = be.Area + frameBE.Area
                                        Dim combU As Double = (be.UValue * be.Area + frameBE.UValue * frameBE.Area) / combArea
                                        If hue_doorData.MaxUValue < combU Then
                                            hue_doorData.MaxUValue = combU
                                            hue_doorData.MaxSurfName = panesurf
                                        End If

                                        If hue_doorData.MinUValue > combU OrElse hue_doorData.MinUValue = 0 Then
                                            hue_doorData.MinUValue = combU
                                            hue_doorData.MinSurfName = panesurf
                                        End If
                                        Exit For
                                    End If
                                Next

                                If Not frameExists Then
                                    If hue_doorData.MaxUValue < be.UValue Then
                                        hue_doorData.MaxUValue = be.UValue
                                        hue_doorData.MaxSurfName = panesurf
                                    End If

                                    If hue_doorData.MinUValue > be.UValue OrElse hue_doorData.MinUValue = 0 Then
                                        hue_doorData.MinUValue = be.UValue
                                        hue_doorData.MinSurfName = panesurf
                                    End If
                                End If
                            End If


                            If be.Name <> "Null" And Right(be.Name, 6) <> "-frame" And Right(be.Name, 5) <> "-pane" Then
                                If hue_doorData.MaxUValue < be.UValue Then
                                    hue_doorData.MaxUValue = be.UValue
                                    hue_doorData.MaxSurfName = be.Name
                                End If

                                If hue_doorData.MinUValue > be.UValue OrElse hue_doorData.MinUValue = 0 Then
                                    hue_doorData.MinUValue = be.UValue
                                    hue_doorData.MinSurfName = be.Name
                                End If
                            End If

                            hue_doorData.TotalArea += be.Area
                            hue_doorData.TotalWeightedUValue += be.UValue * be.Area
                            hue_doorData.WeightedUValue = hue_doorData.TotalWeightedUValue / hue_doorData.TotalArea

                    End Select
                Next
            Next

            ' The all-elements entry is built from the seven category sums after the scan, so its
            ' weighted value equals total U·A over total area across walls, floors, roofs, glazing
            ' and all three door kinds.
            AllBEData.TotalArea = wallData.TotalArea + floorData.TotalArea + roofData.TotalArea + windowData.TotalArea + ped_doorData.TotalArea + veh_doorData.TotalArea + hue_doorData.TotalArea
            AllBEData.TotalWeightedUValue = wallData.TotalWeightedUValue + floorData.TotalWeightedUValue + roofData.TotalWeightedUValue + windowData.TotalWeightedUValue + ped_doorData.TotalWeightedUValue + veh_doorData.TotalWeightedUValue + hue_doorData.TotalWeightedUValue
            AllBEData.WeightedUValue = AllBEData.TotalWeightedUValue / AllBEData.TotalArea

            msgLine = 2008
            ' Writes the finished figures into Check2; it needs the collection complete, so it
            ' runs only after the all-elements sums.
            UpdateBRUKLCheck2(result)

        Catch ex As Exception
            ' Without a BackgroundWorker the error goes to a message box; with one, progress -10
            ' is raised carrying msgLine as the user state, so the listener can tell which stage
            ' failed.
            If bgw Is Nothing Then
                MsgBox("Error Occured: " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.OkOnly, "Error")
            Else
                bgw.ReportProgress(-10, msgLine)
            End If
        End Try


        ' Reached after success or a caught exception alike; after a failure, entries may still
        ' hold placeholder or partly accumulated values.
        Return result
    End Function


    ''' <summary>
    ''' Returns 1, or 0.95 when Check2 records light metering.
    ''' </summary>
    Public Function CalcLightingManagementFactor() As Double
        Dim lightManageFactor As Double = 1

        If Project.BRUKLData.Check2.LIGHT_METERING = True Then
            lightManageFactor -= 0.05
        End If

        Return lightManageFactor
    End Function

    ''' <summary>
    ''' Both tests read the same setting, so at most one reduction applies: 1 by default, 0.99 for
    ''' the 0.9 to 0.95 band, 0.975 above 0.95.
    ''' </summary>
    Public Function CalcPowerFactionManagementFactor() As Double
        Dim pfManageFactor As Double = 1

        If Project.BRUKLData.Check2.ELEC_POWER_FACTOR = enumElecPowerFraction.noughtPointNinetoNoughtPointNineFive Then
            pfManageFactor -= 0.01
        End If

        If Project.BRUKLData.Check2.ELEC_POWER_FACTOR = enumElecPowerFraction.greaterThanNoughtPointNineFive Then
            pfManageFactor -= 0.025
        End If

        Return pfManageFactor
    End Function


    ''' <summary>
    ''' Copies average, maximum and minimum U-values with their surface names into
    ''' Project.BRUKLData.Check2 for walls, floors, roofs, glazing and the three door kinds; the
    ''' all-elements and S6 entries are not written here.
    ''' </summary>
    Private Sub UpdateBRUKLCheck2(ByVal col As Collection(Of HelperClasses.WeightedUValueObj))


        ' ToDictionary needs each Type to appear once, which holds for the collection
        ' CalcWeightedUValue builds; a duplicate Type would make this throw.
        Dim dic As Dictionary(Of Functions.WeightedUValueObjType, HelperClasses.WeightedUValueObj) = col.ToDictionary(Function(x) x.Type)
        Dim uValues As HelperClasses.WeightedUValueObj
        With Project.BRUKLData.Check2
            uValues = dic.Item(Functions.WeightedUValueObjType.Wall)
            ' "0.##" keeps at most two decimals and drops trailing zeros, so 0.2849 becomes "0.28"
            ' and 0.3 stays "0.3".
            .WALL_U_AVE = Format(uValues.WeightedUValue, "0.##")
            .WALL_U_MAX = Format(uValues.MaxUValue, "0.##")
            .WALL_MAX = uValues.MaxSurfName
            .WALL_U_MIN = Format(uValues.MinUValue, "0.##")
            .WALL_MIN = uValues.MinSurfName
            uValues = dic.Item(Functions.WeightedUValueObjType.Floor)
            .FLOOR_U_AVE = Format(uValues.WeightedUValue, "0.##")
            .FLOOR_U_MAX = Format(uValues.MaxUValue, "0.##")
            .FLOOR_MAX = uValues.MaxSurfName
            .FLOOR_U_MIN = Format(uValues.MinUValue, "0.##")
            .FLOOR_MIN = uValues.MinSurfName
            uValues = dic.Item(Functions.WeightedUValueObjType.Roof)
            .ROOF_U_AVE = Format(uValues.WeightedUValue, "0.##")
            .ROOF_U_MAX = Format(uValues.MaxUValue, "0.##")
            .ROOF_MAX = uValues.MaxSurfName
            .ROOF_U_MIN = Format(uValues.MinUValue, "0.##")
            .ROOF_MIN = uValues.MinSurfName
            uValues = dic.Item(Functions.WeightedUValueObjType.Windows)
            .WINROOF_U_AVE = Format(uValues.WeightedUValue, "0.##")
            .WINROOF_U_MAX = Format(uValues.MaxUValue, "0.##")
            .WINROOF_MAX = uValues.MaxSurfName
            .WINROOF_U_MIN = Format(uValues.MinUValue, "0.##")
            .WINROOF_MIN = uValues.MinSurfName
            uValues = dic.Item(Functions.WeightedUValueObjType.PedestrianDoors)
            .P_DOOR_U_AVE = Format(uValues.WeightedUValue, "0.##")
            .P_DOOR_U_MAX = Format(uValues.MaxUValue, "0.##")
            .P_DOOR_MAX = uValues.MaxSurfName
            .P_DOOR_U_MIN = Format(uValues.MinUValue, "0.##")
            .P_DOOR_MIN = uValues.MinSurfName
            uValues = dic.Item(Functions.WeightedUValueObjType.VehicleAccessDoors)
            .V_DOOR_U_AVE = Format(uValues.WeightedUValue, "0.##")
            .V_DOOR_U_MAX = Format(uValues.MaxUValue, "0.##")
            .V_DOOR_MAX = uValues.MaxSurfName
            .V_DOOR_U_MIN = Format(uValues.MinUValue, "0.##")
            .V_DOOR_MIN = uValues.MinSurfName
            uValues = dic.Item(Functions.WeightedUValueObjType.HighUsageEntranceDoors)
            .H_DOOR_U_AVE = Format(uValues.WeightedUValue, "0.##")
            .H_DOOR_U_MAX = Format(uValues.MaxUValue, "0.##")
            .H_DOOR_MAX = uValues.MaxSurfName
            .H_DOOR_U_MIN = Format(uValues.MinUValue, "0.##")
            .H_DOOR_MIN = uValues.MinSurfName
        End With
    End Sub

    ''' <summary>
    ''' Finds the TBD element with the same GUID as myBE and copies one entry of its construction's
    ''' U-value array into myBE.UValue. If no GUID matches, myBE is left unchanged.
    ''' </summary>
    Private Sub CalcUValueBE(ByVal colBE As Collection(Of TBD.buildingElement), ByVal flowDir As Integer, ByVal myBE As BuildingElement)
        Dim tbdBE As TBD.buildingElement = Nothing

        For Each b As TBD.buildingElement In colBE
            If myBE.GUID = b.GUID Then
                tbdBE = b
                Dim myC As TBD.Construction = tbdBE.GetConstruction()
                ' GetUValue returns an array indexed by heat-flow direction; it is held as Object
                ' and indexed late-bound.
                Dim arrU As Object = myC.GetUValue()

                ' Only advanced constructions are read at the caller's flowDir; every other
                ' construction type always uses index 7.
                If myC.type = TBD.ConstructionTypes.tbdCTYPAdvanced Then
                    myBE.UValue = arrU(flowDir)
                Else
                    myBE.UValue = arrU(7) 'Horizontal
                End If
                Exit For
            End If
        Next

        ' The matched element is removed from the caller's collection, so later calls with the
        ' same collection scan fewer items and each TBD element can be matched at most once.
        If tbdBE IsNot Nothing Then
            colBE.Remove(tbdBE)
        End If
    End Sub


    ''' <summary>
    ''' Walks every surface of tbdZone to total exposed roof area, detect internal blinds and find
    ''' the zone's lowest and highest surface extent. It then sets the zone's solar limit from the
    ''' weather-file lookup and its lit type. A zone whose facadeLength is -1, or an unknown weather
    ''' file, gets a solar limit of 0.
    ''' </summary>
    Public Sub CalcSolarVars(ByRef myZone As Zone, ByVal tbdZone As TBD.zone)
        ' Surfaces with inclination below 70 count as roof when they face a zone whose
        ' facadeLength is -1.
        Const dblExpRoofTol As Double = 70

        Dim solarLimitData As HelperClasses.SolarLimitData
        Dim expRoofArea As Double = 0
        Dim facadeWidth As Single = 0
        ' Start values sit far outside any real altitude so the first surface always replaces both
        ' extremes.
        Dim maxBuildingHeight As Single = -999999
        Dim minBuildingHeight As Single = 999999
        Dim hasInternalBlinds As Boolean = False

        ' Starts at 0 as a Long default, so GetSurface is first called with index 0 and the loop
        ' stops at the first index that returns Nothing.
        Dim checkedCount As Long


        ' Zones with facadeLength -1 skip the surface scan entirely, leaving ExposedRoofArea and
        ' InternalBlinds untouched and the solar limit at 0.
        If tbdZone.facadeLength <> -1 Then
            Dim tbdZoneSurface As TBD.zoneSurface = tbdZone.GetSurface(checkedCount)
            While tbdZoneSurface IsNot Nothing

                If tbdZoneSurface.type = TBD.SurfaceType.tbdSTYPInternal Then
                    'gets here because tbd assumes direction is from major to minor so to be sure need to check the source zone against our zone when type -internal.
                    Dim linkedTbdZone As TBD.zone = tbdZoneSurface.linkSurface.zone
                    ' Area is added only when the zone across the link has facadeLength -1 and the
                    ' surface is below the roof inclination tolerance.
                    If linkedTbdZone.facadeLength = -1 AndAlso tbdZoneSurface.inclination < dblExpRoofTol Then
                        expRoofArea += tbdZoneSurface.area
                    End If

                ElseIf tbdZoneSurface.type = TBD.SurfaceType.tbdSTYPunlinked Then
                    Dim sourceTbdZone As TBD.zone = tbdZoneSurface.linkSurface.zone
                    'we have to handle when the facadeLength = -1 differently
                    If sourceTbdZone.facadeLength = -1 Then
                        ' Same roof test for unlinked surfaces, using the zone reached through
                        ' linkSurface.
                        If tbdZoneSurface.inclination < dblExpRoofTol Then
                            expRoofArea += tbdZoneSurface.area
                        End If
                    End If
                End If

                Dim tbdBE As TBD.buildingElement = tbdZoneSurface.buildingElement
                ' Ghost elements are skipped; otherwise only the first material (index 1) of the
                ' construction is checked.
                If Not tbdBE.ghost Then
                    Dim myMaterial As TBD.material = tbdBE.GetConstruction().materials(1)
                    ' Once any surface shows material type 3 flagged as a blind, the zone keeps
                    ' InternalBlinds True for the rest of the scan.
                    If myMaterial.type = 3 AndAlso myMaterial.isBlind Then
                        hasInternalBlinds = True
                    End If
                End If


                'Building Height
                If tbdZoneSurface.altitude - (0.5 * tbdZoneSurface.altitudeRange) < minBuildingHeight Then
                    ' Each surface spans altitude ± half its altitudeRange; e.g. altitude 1.5 with
                    ' range 3 covers 0 to 3, and one at 4.5 with range 3 covers 3 to 6.
                    minBuildingHeight = tbdZoneSurface.altitude - (0.5 * tbdZoneSurface.altitudeRange)
                End If
                If tbdZoneSurface.altitude + (0.5 * tbdZoneSurface.altitudeRange) > maxBuildingHeight Then
                    maxBuildingHeight = tbdZoneSurface.altitude + (0.5 * tbdZoneSurface.altitudeRange)
                End If

                ' Advances to the next surface index; the loop depends on this increment to reach
                ' the Nothing that ends it.
                checkedCount += 1
                tbdZoneSurface = tbdZone.GetSurface(checkedCount)
            End While

            ' Set before the solar limit is chosen because the roof-area branches below read
            ' ExposedRoofArea back from myZone.
            myZone.ExposedRoofArea = expRoofArea
            myZone.InternalBlinds = hasInternalBlinds

            'Facade Width
            facadeWidth = Math.Abs(maxBuildingHeight - minBuildingHeight)


            ' Without a known weather file there is no benchmark row, so the solar limit is set to
            ' 0.
            If WeatherFile <> WeatherFileEnum.Unknown Then


                ' Benchmark values for the project's weather file; the limits below multiply them
                ' by a length or area and by 1000.
                solarLimitData = Project.SolarLimitDataLookup(WeatherFile)


                Select Case myZone.TopLitSideLit
                    Case LitType.Roof_Lit, LitType.Side_Lit
                        'Solar Limit (W/m2) 

                        'Benchmark for column 1 (W/m2) Facade with toplight or sidelight
                        If tbdZone.facadeLength > 0 Then
                            ' A zone with a facade is limited by facade length: 10 m with a
                            ' Bnchmrk1FacadeWidth of 0.5 gives 10 × 0.5 × 1000 = 5000.
                            myZone.SolarLimit = tbdZone.facadeLength * solarLimitData.Bnchmrk1FacadeWidth * 1000
                        ElseIf myZone.Area > myZone.ExposedRoofArea Then
                            ' Without a facade, the larger of floor area and exposed roof area is
                            ' used; when they are equal the roof branch gives the same result.
                            myZone.SolarLimit = myZone.Area * solarLimitData.Bnchmrk2Area * 1000
                        Else
                            myZone.SolarLimit = myZone.ExposedRoofArea * solarLimitData.Bnchmrk2Area * 1000
                        End If
                    Case LitType.Roof_Lit
                        'Solar Limit (W/m2)   
                        If facadeWidth < 6 Then
                            If myZone.Area > myZone.ExposedRoofArea Then
                                myZone.SolarLimit = myZone.Area * solarLimitData.Bnchmrk2Area * 1000
                            Else
                                myZone.SolarLimit = myZone.ExposedRoofArea * solarLimitData.Bnchmrk2Area * 1000
                            End If
                        Else
                            If myZone.Area > myZone.ExposedRoofArea Then
                                myZone.SolarLimit = myZone.Area * solarLimitData.Bnchmrk3Area * 1000
                            Else
                                myZone.SolarLimit = myZone.ExposedRoofArea * solarLimitData.Bnchmrk3Area * 1000
                            End If
                        End If
                End Select
            Else
                myZone.SolarLimit = 0
            End If
        Else
            myZone.SolarLimit = 0
        End If

    End Sub


    ''' <summary>
    ''' Estimates parasitic power from the zone's wall-to-floor area ratio with a quadratic, scaled
    ''' by target illuminance in hundreds. It rounds to two decimals and caps the result at 0.3; the
    ''' Double is returned boxed as Object.
    ''' </summary>
    Public Function CalcNotionalParasiticPower(ByVal tbdZone As TBD.zone, sTargetIlluminance As Double) As Object
        'Work out Parasitic Power 

        Dim WFR As Double = tbdZone.wallFloorAreaRatio
        ' E.g. WFR 0 at 300 gives 2.11 × 3 × 0.03 = 0.1899, rounded to 0.19; WFR 1 at 500 gives
        ' 2.187 × 5 × 0.03 ≈ 0.328, rounded to 0.33 and then capped.
        Dim parasiticPower As Double = (2.11 + 0.008 * WFR + 0.069 * WFR * WFR) * (sTargetIlluminance / 100) * 0.03


        parasiticPower = Math.Round(parasiticPower, 2)

        ' Rounding happens before the cap, so any value that rounds above 0.3 is returned as
        ' exactly 0.3.
        If parasiticPower > 0.3 Then
            parasiticPower = 0.3
        End If

        Return parasiticPower
    End Function

    ''' <summary>
    ''' Sums the areas of an element's zone surfaces as Single. The collection is indexed from 1 and
    ''' read until the first index that yields Nothing; an element with no surfaces returns 0.
    ''' </summary>
    Private Function CalcBESurfaceArea(ByVal BE As TBD.buildingElement) As Single
        Dim intCount As Integer
        Dim dblArea As Single = 0
        Dim dblTempArea As Single

        intCount = 1

        ' Each surface is fetched twice per pass, once for the Nothing test and once for its area.
        Do Until BE.zoneSurfaces(intCount) Is Nothing
            dblTempArea = CSng(BE.zoneSurfaces(intCount).area)

            dblArea += dblTempArea

            intCount += 1
        Loop
        Return dblArea
    End Function

#End Region

End Class
