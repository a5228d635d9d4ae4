' Aggregates building-element U-values into area-weighted averages per category, with the highest
' and lowest element in each, and copies the results into the BRUKL check-2 record. It also holds
' a power-factor multiplier and a routine that reads one element's U-value from a TBD
' construction. CalcWeightedUValue first calls UpdateBEUValues. It then walks every element of
' every source set, sorts each one by BEType into an accumulator object, and passes the list to
' UpdateBRUKLCheck2, which writes seven categories as formatted fields. The activeRun argument
' decides whether the project's check-2 record or that run's record receives the values.
Option Strict Off
Option Explicit On

Imports UKBRData.Functions
Imports System.ComponentModel
Imports System.Threading.Thread
Imports System.Collections.ObjectModel
Imports System.Linq

Partial Public Class Building
    Implements TPDx.IXmlSerialise


    ''' <summary>
    ''' Returns ten accumulator objects, one per WeightedUValueObjType. Seven are filled from
    ''' elements, the totals entry is derived from those seven, and the flat and pitched roof
    ''' entries keep their constructed state. Exceptions are not rethrown: the partly filled list is
    ''' still returned, and the failure is shown in a message box or reported through the background
    ''' worker.
    ''' </summary>
    Public Function CalcWeightedUValue(Optional ByVal bgw As System.ComponentModel.BackgroundWorker = Nothing, Optional ByRef activeRun As Run = Nothing) As Collection(Of HelperClasses.WeightedUValueObj)
        ' Updated Based On TM54, Dec 2012
        'Calculates Weighted Average U-Value
        Dim block As Integer = 2007
        ' Declared outside the Try so the Return at the end can still hand back whatever was built
        ' if an exception is caught.
        Dim resultsList As New Collection(Of HelperClasses.WeightedUValueObj)
        Try
            ' Called before any element is read, so the loops below aggregate the U-values it
            ' leaves on the elements. A failure here also lands in the Catch with block still
            ' 2007.
            UpdateBEUValues(bgw)

            ' Each accumulator starts with a message naming the empty case. Its totals, min, max
            ' and names change only when a matching element is met below.
            Dim WallCollection As New HelperClasses.WeightedUValueObj("No walls in project", WeightedUValueObjType.Wall) 'assume no wall elements
            Dim FloorCollection As New HelperClasses.WeightedUValueObj("No floors in project", WeightedUValueObjType.Floor) 'assume no floor elements
            Dim RoofCollections As New HelperClasses.WeightedUValueObj("No roofs in project", WeightedUValueObjType.Roof) 'assume no roof elements
            Dim WindRoofCollection As New HelperClasses.WeightedUValueObj("No windows or rooflights in project", WeightedUValueObjType.Windows) 'assume no window/rooflights elements
            'only two door types e.g. not curtain wall
            Dim PdoorsCollection As New HelperClasses.WeightedUValueObj("No personal doors in project", WeightedUValueObjType.PedestrianDoors) 'assume no pedestrian doors
            Dim VdoorsCollection As New HelperClasses.WeightedUValueObj("No vehicle doors in project", WeightedUValueObjType.VehicleAccessDoors) 'assume no vehicle doors
            Dim HdoorsCollection As New HelperClasses.WeightedUValueObj("No high usage entrance doors in project", WeightedUValueObjType.HighUsageEntranceDoors) 'assume no high usage doors
            ' Filled only after the loops, as the sum of the seven element categories.
            Dim TotalsCollection As New HelperClasses.WeightedUValueObj("NA", WeightedUValueObjType.AllElements) ' this is  only used as a place holder
            ' The flat and pitched roof entries are added to the list, but no element is routed to
            ' them here.
            Dim flatCollection As New HelperClasses.WeightedUValueObj("No flat roof in project", WeightedUValueObjType.S6FlatRoof) 'assume no flat roofs
            Dim pitchedCollection As New HelperClasses.WeightedUValueObj("No pitched roof in project", WeightedUValueObjType.S6PitchedRoof) 'assume no pitched roofs
            ' Each entry must have a distinct Type, because UpdateBRUKLCheck2 builds a dictionary
            ' keyed on Type and would throw on a duplicate key.
            resultsList.Add(WallCollection)
            resultsList.Add(FloorCollection)
            resultsList.Add(RoofCollections)
            resultsList.Add(WindRoofCollection)
            resultsList.Add(PdoorsCollection)
            resultsList.Add(VdoorsCollection)
            resultsList.Add(HdoorsCollection)
            resultsList.Add(TotalsCollection)
            resultsList.Add(flatCollection)
            resultsList.Add(pitchedCollection)
            'find all building elements calc max/min/weighted for each group
            ' find each building element in the studies and put into 1 of 7 catagories
            For Each aSourceSet As SourceSet In Me.SourceSets
                For Each aBE As BuildingElement In aSourceSet.BuildingElements
                    Select Case aBE.BEType
                        Case BuildingElementType.ExternalWalls
                            'catagories walls - all types
                            If (WallCollection.MaxUValue < aBE.UValue) Then
                                WallCollection.MaxUValue = aBE.UValue
                                WallCollection.MaxSurfName = aBE.Name
                            End If
                            ' A MinUValue of zero is treated as not yet set, so the first element
                            ' always takes the minimum. An element with U-value zero would be
                            ' replaced as minimum by the next element.
                            If (WallCollection.MinUValue > aBE.UValue) Or (WallCollection.MinUValue = 0) Then
                                WallCollection.MinUValue = aBE.UValue
                                WallCollection.MinSurfName = aBE.Name
                            End If
                            ' The running area and U times area sums are kept, and the weighted
                            ' average is recomputed after every element, so it is current whenever
                            ' the loops stop. Example: walls of 100 m² at 0.3 and 50 m² at 0.6
                            ' give (30 + 30) / 150 = 0.4.
                            WallCollection.TotalArea = WallCollection.TotalArea + aBE.Area
                            WallCollection.TotalWeightedUValue = WallCollection.TotalWeightedUValue + (aBE.UValue * aBE.Area)
                            WallCollection.WeightedUValue = WallCollection.TotalWeightedUValue / WallCollection.TotalArea
                        ' Floor elements get the same max, min and weighted accumulation as walls,
                        ' in their own accumulator.
                        Case BuildingElementType.ExposedAndGroundFloors
                            'catagories floors - all types
                            If (FloorCollection.MaxUValue < aBE.UValue) Then
                                FloorCollection.MaxUValue = aBE.UValue
                                FloorCollection.MaxSurfName = aBE.Name
                            End If
                            If (FloorCollection.MinUValue > aBE.UValue) Or (FloorCollection.MinUValue = 0) Then
                                FloorCollection.MinUValue = aBE.UValue
                                FloorCollection.MinSurfName = aBE.Name
                            End If
                            FloorCollection.TotalArea = FloorCollection.TotalArea + aBE.Area
                            FloorCollection.TotalWeightedUValue = FloorCollection.TotalWeightedUValue + (aBE.UValue * aBE.Area)
                            FloorCollection.WeightedUValue = FloorCollection.TotalWeightedUValue / FloorCollection.TotalArea
                        ' Roof elements likewise. Flat and pitched roof entries are not touched
                        ' here.
                        Case BuildingElementType.Roof
                            If (RoofCollections.MaxUValue < aBE.UValue) Then
                                RoofCollections.MaxUValue = aBE.UValue
                                RoofCollections.MaxSurfName = aBE.Name
                            End If
                            If (RoofCollections.MinUValue > aBE.UValue) Or (RoofCollections.MinUValue = 0) Then
                                RoofCollections.MinUValue = aBE.UValue
                                RoofCollections.MinSurfName = aBE.Name
                            End If
                            RoofCollections.TotalArea = RoofCollections.TotalArea + aBE.Area
                            RoofCollections.TotalWeightedUValue = RoofCollections.TotalWeightedUValue + (aBE.UValue * aBE.Area)
                            RoofCollections.WeightedUValue = RoofCollections.TotalWeightedUValue / RoofCollections.TotalArea
                        ' Curtain walling, windows, rooflights and roof windows share one
                        ' accumulator. Min and max are judged per opening, while the totals below
                        ' are added per element, so pane and frame elements are weighted
                        ' separately in the average.
                        Case BuildingElementType.CurtainWalling, BuildingElementType.Windows, BuildingElementType.Rooflights, BuildingElementType.RoofWindows
                            ' Handles elements named with a -pane suffix. The text before the
                            ' suffix is the base name, e.g. 'W1-pane' gives 'W1', and 'W1-frame'
                            ' is looked up only within the same source set. Elements named exactly
                            ' 'Null' are skipped for min and max.
                            If (aBE.Name <> "Null") And (Right(aBE.Name, 6) <> "-frame") And (Right(aBE.Name, 5) = "-pane") Then
                                Dim FrameName As String = Left(aBE.Name, aBE.Name.Length - 5)
                                Dim foundFrame As Boolean = False
                                ' Linear scan for each pane; the first element with the frame name
                                ' wins because of the Exit For.
                                For Each tmpBE As BuildingElement In aSourceSet.BuildingElements
                                    If tmpBE.Name = FrameName + "-frame" Then
                                        'add pane and frame together and calculate weighted u-value == no principled rationale for this method but will do for now
                                        foundFrame = True
                                        Dim FrameObj As BuildingElement = tmpBE
                                        Dim NewArea As Double = aBE.Area + tmpBE.Area
                                        ' Pane and frame are combined into one area-weighted
                                        ' U-value, used for min and max only. Example: a pane of 8
                                        ' m² at 1.6 and a frame of 2 m² at 3.0 give (12.8 + 6.0) /
                                        ' 10 = 1.88, recorded under the base name.
                                        Dim newAvg As Double = ((aBE.UValue * aBE.Area) + (FrameObj.UValue * tmpBE.Area)) / NewArea
                                        If WindRoofCollection.MaxUValue < newAvg Then
                                            WindRoofCollection.MaxUValue = newAvg
                                            WindRoofCollection.MaxSurfName = FrameName
                                        End If
                                        If (WindRoofCollection.MinUValue > newAvg) Or (WindRoofCollection.MinUValue = 0) Then
                                            WindRoofCollection.MinUValue = newAvg
                                            WindRoofCollection.MinSurfName = FrameName
                                        End If
                                        Exit For
                                    End If
                                Next
                                ' With no frame found, the pane's own U-value is used, still
                                ' reported under the base name without the suffix.
                                If foundFrame = False Then
                                    'just treat pane as element and ignore it's frame. Happens if element only has a pane (e.g. some templates)
                                    If (WindRoofCollection.MaxUValue < aBE.UValue) Then
                                        WindRoofCollection.MaxUValue = aBE.UValue
                                        WindRoofCollection.MaxSurfName = FrameName
                                    End If
                                    If (WindRoofCollection.MinUValue > aBE.UValue) Or (WindRoofCollection.MinUValue = 0) Then
                                        WindRoofCollection.MinUValue = aBE.UValue
                                        WindRoofCollection.MinSurfName = FrameName
                                    End If
                                End If
                            End If
                            ' started addedd frame and output glazing seperately
                            If (aBE.Name <> "Null") And (Right(aBE.Name, 6) <> "-frame") And (Right(aBE.Name, 5) <> "-pane") Then
                                'templates not named like frame or pane
                                If (WindRoofCollection.MaxUValue < aBE.UValue) Then
                                    WindRoofCollection.MaxUValue = aBE.UValue
                                    WindRoofCollection.MaxSurfName = aBE.Name
                                End If
                                If (WindRoofCollection.MinUValue > aBE.UValue) Or (WindRoofCollection.MinUValue = 0) Then
                                    WindRoofCollection.MinUValue = aBE.UValue
                                    WindRoofCollection.MinSurfName = aBE.Name
                                End If
                            End If
                            'all window and/or roofs in 1 collection
                            WindRoofCollection.TotalArea = WindRoofCollection.TotalArea + aBE.Area
                            WindRoofCollection.TotalWeightedUValue = WindRoofCollection.TotalWeightedUValue + (aBE.UValue * aBE.Area)
                            WindRoofCollection.WeightedUValue = WindRoofCollection.TotalWeightedUValue / WindRoofCollection.TotalArea
                        ' Pedestrian doors repeat the pane and frame handling of the glazing case,
                        ' using their own accumulator.
                        Case BuildingElementType.PedestrianDoors
                            If (aBE.Name <> "Null") And (Right(aBE.Name, 6) <> "-frame") And (Right(aBE.Name, 5) = "-pane") Then
                                'some templates contain doors and frames named differently
                                Dim FrameName As String = Left(aBE.Name, Len(aBE.Name) - 5)
                                Dim foundFrame As Boolean = False
                                For Each tmpBE As BuildingElement In aSourceSet.BuildingElements
                                    If tmpBE.Name = FrameName + "-frame" Then
                                        'add pane and frame together and calculate weighted u-value == no principled rationale for this method but will do for now
                                        foundFrame = True
                                        Dim FrameObj As BuildingElement = tmpBE
                                        Dim NewArea As Double = aBE.Area + FrameObj.Area
                                        Dim newAvg As Double = ((aBE.UValue * aBE.Area) + (FrameObj.UValue * FrameObj.Area)) / NewArea
                                        If PdoorsCollection.MaxUValue < newAvg Then
                                            PdoorsCollection.MaxUValue = newAvg
                                            PdoorsCollection.MaxSurfName = FrameName
                                        End If
                                        If (PdoorsCollection.MinUValue > newAvg) Or (PdoorsCollection.MinUValue = 0) Then
                                            PdoorsCollection.MinUValue = newAvg
                                            PdoorsCollection.MinSurfName = FrameName
                                        End If
                                        Exit For
                                    End If
                                Next
                                If foundFrame = False Then
                                    'just treat pane as element and ignore it's frame. Happens if element only has a pane (e.g. some templates)
                                    If (PdoorsCollection.MaxUValue < aBE.UValue) Then
                                        PdoorsCollection.MaxUValue = aBE.UValue
                                        PdoorsCollection.MaxSurfName = FrameName
                                    End If
                                    If (PdoorsCollection.MinUValue > aBE.UValue) Or (PdoorsCollection.MinUValue = 0) Then
                                        PdoorsCollection.MinUValue = aBE.UValue
                                        PdoorsCollection.MinSurfName = FrameName
                                    End If
                                End If
                            End If
                            ' started addedd frame and output glazing seperately
                            If (aBE.Name <> "Null") And (Right(aBE.Name, 6) <> "-frame") And (Right(aBE.Name, 5) <> "-pane") Then
                                If (PdoorsCollection.MaxUValue < aBE.UValue) Then
                                    PdoorsCollection.MaxUValue = aBE.UValue
                                    PdoorsCollection.MaxSurfName = aBE.Name
                                End If
                                If (PdoorsCollection.MinUValue > aBE.UValue) Or (PdoorsCollection.MinUValue = 0) Then
                                    PdoorsCollection.MinUValue = aBE.UValue
                                    PdoorsCollection.MinSurfName = aBE.Name
                                End If
                            End If
                            'all personel pedestrian doors in one collection
                            PdoorsCollection.TotalArea = PdoorsCollection.TotalArea + aBE.Area
                            PdoorsCollection.TotalWeightedUValue = PdoorsCollection.TotalWeightedUValue + (aBE.UValue * aBE.Area)
                            PdoorsCollection.WeightedUValue = PdoorsCollection.TotalWeightedUValue / PdoorsCollection.TotalArea
                        ' Vehicle access doors use the same pane and frame handling, with their
                        ' own accumulator.
                        Case BuildingElementType.VehicleAccessDoors
                            If (aBE.Name <> "Null") And (Right(aBE.Name, 6) <> "-frame") And (Right(aBE.Name, 5) = "-pane") Then
                                'some templates contain doors and frames named differently
                                Dim FrameName As String = Left(aBE.Name, Len(aBE.Name) - 5)
                                Dim foundFrame As Boolean = False
                                For Each tmpBE As BuildingElement In aSourceSet.BuildingElements
                                    If tmpBE.Name = FrameName + "-frame" Then
                                        'add pane and frame together and calculate weighted u-value == no principled rationale for this method but will do for now
                                        foundFrame = True
                                        Dim FrameObj As BuildingElement = tmpBE
                                        Dim NewArea As Double = aBE.Area + FrameObj.Area
                                        Dim newAvg As Double = ((aBE.UValue * aBE.Area) + (FrameObj.UValue * FrameObj.Area)) / NewArea
                                        If VdoorsCollection.MaxUValue < newAvg Then
                                            VdoorsCollection.MaxUValue = newAvg
                                            VdoorsCollection.MaxSurfName = FrameName
                                        End If
                                        If (VdoorsCollection.MinUValue > newAvg) Or (VdoorsCollection.MinUValue = 0) Then
                                            VdoorsCollection.MinUValue = newAvg
                                            VdoorsCollection.MinSurfName = FrameName
                                        End If
                                        Exit For
                                    End If
                                Next
                                If foundFrame = False Then
                                    'just treat pane as element and ignore it's frame. Happens if element only has a pane (e.g. some templates)
                                    If (VdoorsCollection.MaxUValue < aBE.UValue) Then
                                        VdoorsCollection.MaxUValue = aBE.UValue
                                        VdoorsCollection.MaxSurfName = FrameName
                                    End If
                                    If (VdoorsCollection.MinUValue > aBE.UValue) Or (VdoorsCollection.MinUValue = 0) Then
                                        VdoorsCollection.MinUValue = aBE.UValue
                                        VdoorsCollection.MinSurfName = FrameName
                                    End If
                                End If
                            End If
                            ' started addedd frame and output glazing seperately
                            If (aBE.Name <> "Null") And (Right(aBE.Name, 6) <> "-frame") And (Right(aBE.Name, 5) <> "-pane") Then
                                If (VdoorsCollection.MaxUValue < aBE.UValue) Then
                                    VdoorsCollection.MaxUValue = aBE.UValue
                                    VdoorsCollection.MaxSurfName = aBE.Name
                                End If
                                If (VdoorsCollection.MinUValue > aBE.UValue) Or (VdoorsCollection.MinUValue = 0) Then
                                    VdoorsCollection.MinUValue = aBE.UValue
                                    VdoorsCollection.MinSurfName = aBE.Name
                                End If
                            End If
                            VdoorsCollection.TotalArea = VdoorsCollection.TotalArea + aBE.Area
                            VdoorsCollection.TotalWeightedUValue = VdoorsCollection.TotalWeightedUValue + (aBE.UValue * aBE.Area)
                            VdoorsCollection.WeightedUValue = VdoorsCollection.TotalWeightedUValue / VdoorsCollection.TotalArea
                        ' High usage entrance doors use the same pane and frame handling, with
                        ' their own accumulator.
                        Case BuildingElementType.HighUsageEntranceDoors
                            If (aBE.Name <> "Null") And (Right(aBE.Name, 6) <> "-frame") And (Right(aBE.Name, 5) = "-pane") Then
                                'some templates contain doors and frames named differently
                                Dim FrameName As String = Left(aBE.Name, Len(aBE.Name) - 5)
                                Dim foundFrame As Boolean = False
                                For Each tmpBE As BuildingElement In aSourceSet.BuildingElements
                                    If tmpBE.Name = FrameName + "-frame" Then
                                        'add pane and frame together and calculate weighted u-value == no principled rationale for this method but will do for now
                                        foundFrame = True
                                        Dim FrameObj As BuildingElement = tmpBE
                                        Dim NewArea As Double = aBE.Area + FrameObj.Area
                                        Dim newAvg As Double = ((aBE.UValue * aBE.Area) + (FrameObj.UValue * FrameObj.Area)) / NewArea
                                        If HdoorsCollection.MaxUValue < newAvg Then
                                            HdoorsCollection.MaxUValue = newAvg
                                            HdoorsCollection.MaxSurfName = FrameName
                                        End If
                                        If (HdoorsCollection.MinUValue > newAvg) Or (HdoorsCollection.MinUValue = 0) Then
                                            HdoorsCollection.MinUValue = newAvg
                                            HdoorsCollection.MinSurfName = FrameName
                                        End If
                                        Exit For
                                    End If
                                Next
                                If foundFrame = False Then
                                    'just treat pane as element and ignore it's frame. Happens if element only has a pane (e.g. some templates)
                                    If (HdoorsCollection.MaxUValue < aBE.UValue) Then
                                        HdoorsCollection.MaxUValue = aBE.UValue
                                        HdoorsCollection.MaxSurfName = FrameName
                                    End If
                                    If ((HdoorsCollection.MinUValue > aBE.UValue) Or (HdoorsCollection.MinUValue = 0)) Then
                                        HdoorsCollection.MinUValue = aBE.UValue
                                        HdoorsCollection.MinSurfName = FrameName
                                    End If
                                End If
                            End If
                            ' started addedd frame and output glazing seperately
                            If (aBE.Name <> "Null") And (Right(aBE.Name, 6) <> "-frame") And (Right(aBE.Name, 5) <> "-pane") Then
                                If (HdoorsCollection.MaxUValue < aBE.UValue) Then
                                    HdoorsCollection.MaxUValue = aBE.UValue
                                    HdoorsCollection.MaxSurfName = aBE.Name
                                End If
                                If (HdoorsCollection.MinUValue > aBE.UValue) Or (HdoorsCollection.MinUValue = 0) Then
                                    HdoorsCollection.MinUValue = aBE.UValue
                                    HdoorsCollection.MinSurfName = aBE.Name
                                End If
                            End If
                            HdoorsCollection.TotalArea = HdoorsCollection.TotalArea + aBE.Area
                            HdoorsCollection.TotalWeightedUValue = HdoorsCollection.TotalWeightedUValue + (aBE.UValue * aBE.Area)
                            HdoorsCollection.WeightedUValue = HdoorsCollection.TotalWeightedUValue / HdoorsCollection.TotalArea
                    End Select
                Next
            Next

            'calc  grand total 
            TotalsCollection.TotalArea = WallCollection.TotalArea + FloorCollection.TotalArea + RoofCollections.TotalArea + WindRoofCollection.TotalArea + PdoorsCollection.TotalArea + VdoorsCollection.TotalArea + HdoorsCollection.TotalArea
            TotalsCollection.TotalWeightedUValue = WallCollection.TotalWeightedUValue + FloorCollection.TotalWeightedUValue + RoofCollections.TotalWeightedUValue + WindRoofCollection.TotalWeightedUValue + PdoorsCollection.TotalWeightedUValue + VdoorsCollection.TotalWeightedUValue + HdoorsCollection.TotalWeightedUValue
            TotalsCollection.WeightedUValue = TotalsCollection.TotalWeightedUValue / TotalsCollection.TotalArea
            ' now UpDate BRUKL_CHECK2 
            block = 2008
            ' activeRun is passed on, so the results go to that run's record rather than the
            ' project's.
            UpdateBRUKLCheck2(resultsList, activeRun)
        Catch ex As Exception
            ' Without a background worker, the error is shown to the user with its stack trace.
            ' With one, only the -10 progress code and the stage marker are reported, and the
            ' exception details are not passed on.
            If bgw Is Nothing Then
                MsgBox("Error Occured: " & ex.Message + vbNewLine + vbNewLine + ex.StackTrace, MsgBoxStyle.OkOnly, "Error")
            Else
                bgw.ReportProgress(-10, block)
            End If
        End Try
        ' Return resutls
        Return resultsList
    End Function

    ''' <summary>
    ''' Returns a multiplier that starts at 1: 0.99 when ELEC_POWER_FACTOR is
    ''' noughtPointNinetoNoughtPointNineFive, 0.975 when it is greaterThanNoughtPointNineFive, and 1
    ''' for any other setting. Both tests compare the same property with different values, so at
    ''' most one reduction applies.
    ''' </summary>
    Public Function CalcPowerFactionManagementFactor() As Double
        'v 1.3
        ' Power Factor Management Factor as per page 26 of response document 22/11/10
        Dim newMF As Double = 1
        If Project.BRUKLData.Check2.ELEC_POWER_FACTOR = enumElecPowerFraction.noughtPointNinetoNoughtPointNineFive Then
            newMF = newMF - 0.01
        End If
        If Project.BRUKLData.Check2.ELEC_POWER_FACTOR = enumElecPowerFraction.greaterThanNoughtPointNineFive Then
            newMF = newMF - 0.025
        End If
        Return newMF
    End Function

    ''' <summary>
    ''' Copies seven of the ten accumulators into the check-2 record as formatted values and element
    ''' names. The totals, flat and pitched entries are not written.
    ''' </summary>
    Private Sub UpdateBRUKLCheck2(ByVal col As Collection(Of HelperClasses.WeightedUValueObj), Optional ByVal activeRun As Run = Nothing)
        ' Keyed on Type so each category is fetched directly. ToDictionary throws on duplicate
        ' types, and a missing type would make the lookups below throw KeyNotFoundException.
        Dim colList As Dictionary(Of WeightedUValueObjType, HelperClasses.WeightedUValueObj) = col.ToDictionary(Function(x) x.Type)

        'finally update results in bruk check2 data and dictionary.
        Dim objBrukCheck2 As BRUKL_CHECK2 = Project.BRUKLData.Check2
        ' The project's record is the default target; a supplied run redirects all writes to that
        ' run's own record.
        If activeRun IsNot Nothing Then objBrukCheck2 = activeRun.BRUKLData.Check2
        With objBrukCheck2
            Dim tmpVal As HelperClasses.WeightedUValueObj
            'Walls
            tmpVal = colList(WeightedUValueObjType.Wall)
            ' The format "0.##" rounds to at most two decimals and drops trailing zeros, e.g.
            ' 0.256 becomes "0.26" and 1.5 stays "1.5". A category with no elements writes its
            ' constructed values and names.
            .WALL_U_AVE = Format(tmpVal.WeightedUValue, "0.##")
            .WALL_U_MAX = Format(tmpVal.MaxUValue, "0.##")
            .WALL_MAX = tmpVal.MaxSurfName
            .WALL_U_MIN = Format(tmpVal.MinUValue, "0.##")
            .WALL_MIN = tmpVal.MinSurfName
            'Floor
            tmpVal = colList(WeightedUValueObjType.Floor)
            .FLOOR_U_AVE = Format(tmpVal.WeightedUValue, "0.##")
            .FLOOR_U_MAX = Format(tmpVal.MaxUValue, "0.##")
            .FLOOR_MAX = tmpVal.MaxSurfName
            .FLOOR_U_MIN = Format(tmpVal.MinUValue, "0.##")
            .FLOOR_MIN = tmpVal.MinSurfName
            'Roof
            tmpVal = colList(WeightedUValueObjType.Roof)
            .ROOF_U_AVE = Format(tmpVal.WeightedUValue, "0.##")
            .ROOF_U_MAX = Format(tmpVal.MaxUValue, "0.##")
            .ROOF_MAX = tmpVal.MaxSurfName
            .ROOF_U_MIN = Format(tmpVal.MinUValue, "0.##")
            .ROOF_MIN = tmpVal.MinSurfName
            'Windows/Rooflights
            tmpVal = colList(WeightedUValueObjType.Windows)
            .WINROOF_U_AVE = Format(tmpVal.WeightedUValue, "0.##")
            .WINROOF_U_MAX = Format(tmpVal.MaxUValue, "0.##")
            .WINROOF_MAX = tmpVal.MaxSurfName
            .WINROOF_U_MIN = Format(tmpVal.MinUValue, "0.##")
            .WINROOF_MIN = tmpVal.MinSurfName
            'Personel Pedestrian Doors 
            tmpVal = colList(WeightedUValueObjType.PedestrianDoors)
            .P_DOOR_U_AVE = Format(tmpVal.WeightedUValue, "0.##")
            .P_DOOR_U_MAX = Format(tmpVal.MaxUValue, "0.##")
            .P_DOOR_MAX = tmpVal.MaxSurfName
            .P_DOOR_U_MIN = Format(tmpVal.MinUValue, "0.##")
            .P_DOOR_MIN = tmpVal.MinSurfName
            ' Vehicel Access Doors
            tmpVal = colList(WeightedUValueObjType.VehicleAccessDoors)
            .V_DOOR_U_AVE = Format(tmpVal.WeightedUValue, "0.##")
            .V_DOOR_U_MAX = Format(tmpVal.MaxUValue, "0.##")
            .V_DOOR_MAX = tmpVal.MaxSurfName
            .V_DOOR_U_MIN = Format(tmpVal.MinUValue, "0.##")
            .V_DOOR_MIN = tmpVal.MinSurfName
            ' High Usage Entrance Doors
            tmpVal = colList(WeightedUValueObjType.HighUsageEntranceDoors)
            .H_DOOR_U_AVE = Format(tmpVal.WeightedUValue, "0.##")
            .H_DOOR_U_MAX = Format(tmpVal.MaxUValue, "0.##")
            .H_DOOR_MAX = tmpVal.MaxSurfName
            .H_DOOR_U_MIN = Format(tmpVal.MinUValue, "0.##")
            .H_DOOR_MIN = tmpVal.MinSurfName
        End With
    End Sub

    ''' <summary>
    ''' Finds the element in colBE whose GUID matches myBE, asks its TBD construction for U-values,
    ''' and stores one of them in myBE.UValue. Opaque constructions use the entry at index flowDir;
    ''' every other construction type uses the entry at index 7.
    ''' </summary>
    Private Sub CalcUValueBE(ByVal colBE As Collection(Of TBD.buildingElement), ByVal flowDir As Integer, ByVal myBE As BuildingElement)
        'MOVED TO BUILDING CLASS FROM BUILDINGELEMENT CLASS 20/09/11
        ' upadtes myBE uValue either by selecting existing tbd.beType, or calculating it in TBD
        'Transfer U-Value to .UKBR BE
        Dim aBE As TBD.buildingElement = Nothing
        ' Only the first GUID match is used because of the Exit For. With no match, myBE is left
        ' unchanged and nothing is removed.
        For Each tmpBE As TBD.buildingElement In colBE
            If myBE.GUID = tmpBE.GUID Then
                aBE = tmpBE
                Dim aConst As TBD.Construction = aBE.GetConstruction
                Dim tbdUs As Object
                ' A failure in GetUValue is replaced with a new exception naming the construction
                ' and the element. The original exception is not kept as the inner exception.
                Try
                    tbdUs = aConst.GetUValue()
                Catch
                    Throw New Exception(String.Format("A U-value could not be calculated for the construction '{0}', as it has not been setup correctly. ", aConst.name) +
                                              String.Format("As this construction is applied to the building element '{0}', you will need to correct this before trying to simulate the studio.", tmpBE.name))
                End Try
                If aConst.type = TBD.ConstructionTypes.tcdOpaqueConstruction Then
                    myBE.UValue = tbdUs(flowDir)
                Else
                    myBE.UValue = tbdUs(7)
                End If
                Exit For
            End If
        Next
        ' The match is removed after the loop, since removing it during For Each would invalidate
        ' the enumerator. Because the collection object is shared with the caller, later calls
        ' search fewer elements, and an element can be matched only once.
        If Not aBE Is Nothing Then colBE.Remove(aBE)
    End Sub


End Class
