' Computes area-weighted U-values for each category of building envelope element across every
' source set of the building, and derives a power factor multiplier from the project's BRUKL check
' data. CalcWeightedUValue first calls UpdateBEUValues, then creates twelve WeightedUValueObj
' accumulators, walks every BuildingElement of every SourceSet, and routes each one by its BEType
' into one or more accumulators. Walls, floors and roofs are handed to AddBEData, while glazing
' and door elements are handled inline so that a "-pane" element can be merged with its "-frame"
' partner from the same source set before maximum and minimum U-values are tracked. The filled
' collection is passed to UpdateBRUKLCheck2 with the caller's run and then returned.
' CalcPowerFactionManagementFactor stands apart and only reads Project.BRUKLData.Check2.
#Region "Imports"

Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports TPDx2021
Imports Ionic.Zip
Imports SpreadsheetLight
Imports UKBRData2021.HelperClasses

#End Region 'Imports


#Disable Warning IDE1006 ' Naming Styles

Partial Public Class Building
#Enable Warning IDE1006 ' Naming Styles


#Region "Properties"


#End Region 'Properties


#Region "Methods"

#Region "2008 - limitations on ADF"

    ''' <summary>
    ''' Builds one accumulator per element category, fills each with running totals, weighted
    ''' U-values and extreme surfaces, and returns all of them. A caller may supply a
    ''' BackgroundWorker to receive an error code instead of a message box. A caller may also supply
    ''' a Run, which is passed by reference to UpdateBRUKLCheck2. The collection is returned even
    ''' when an exception interrupts the work, so callers can receive partial or empty results.
    ''' </summary>
    Public Function CalcWeightedUValue(Optional bgw As BackgroundWorker = Nothing, Optional ByRef activeRun As Run = Nothing) As Collection(Of WeightedUValueObj)
        ' Stage marker reported through the BackgroundWorker on failure. It stays 2007 for any
        ' exception raised while updating element values or accumulating, and becomes 2008 only
        ' once accumulation has finished.
        Dim progInt As Integer = 2007

        ' Result collection. It is declared before the Try so that the Return at the end can hand
        ' back whatever was added before an exception.
        Dim wwusvo As New Collection(Of WeightedUValueObj)

        Dim CurrWUVO As WeightedUValueObj
        Dim FloorsWUVO As WeightedUValueObj
        Dim PitchedRoofWUVO As WeightedUValueObj
        Dim FlatRoofWUVO As WeightedUValueObj

        Dim WindowsAndRoofLightsWUVO As WeightedUValueObj
        Dim RooflightsWUVO As WeightedUValueObj
        Dim PersonnelDoorsWUVO As WeightedUValueObj
        Dim VehicaleAccessSimilarLargeDoorsWUVO As WeightedUValueObj
        Dim HighUsageEntranceDoorsWUVO As WeightedUValueObj
        Dim AllRoofsWUVO As WeightedUValueObj

        Dim JustWindowsWUVO As WeightedUValueObj
        Dim JustRoofWindowsWUVO As WeightedUValueObj

        Try

            ' Called before any accumulator is created. If it throws, control jumps straight to
            ' the Catch and the method returns an empty collection.
            UpdateBEUValues(bgw)

            ' Each accumulator is built with a text for the case where no element of its kind is
            ' found, plus a type tag. The type tag, not the position in the list, identifies the
            ' category.
            CurrWUVO = New WeightedUValueObj("No walls in project", Functions.WeightedUValueObjType.Walls)
            FloorsWUVO = New WeightedUValueObj("No floors in project", Functions.WeightedUValueObjType.Floors)
            PitchedRoofWUVO = New WeightedUValueObj("No pitched roofs in project", Functions.WeightedUValueObjType.PitchedRoofs)
            FlatRoofWUVO = New WeightedUValueObj("No flat roofs in project", Functions.WeightedUValueObjType.FlatRoofs)

            WindowsAndRoofLightsWUVO = New WeightedUValueObj("No windows or roof windows in project", Functions.WeightedUValueObjType.WindowsRoofWindows)
            RooflightsWUVO = New WeightedUValueObj("No rooflights in project", Functions.WeightedUValueObjType.Rooflights)
            PersonnelDoorsWUVO = New WeightedUValueObj("No personnel doors in project", Functions.WeightedUValueObjType.PersonnelDoors)
            VehicaleAccessSimilarLargeDoorsWUVO = New WeightedUValueObj("No vehicle access or similar large doors in project", Functions.WeightedUValueObjType.VehicleAccessSimilarLargeDoors)
            HighUsageEntranceDoorsWUVO = New WeightedUValueObj("No high usage entrance doors in project", Functions.WeightedUValueObjType.HighUsageEntranceDoors)
            ' Receives both pitched and flat roofs, so its totals overlap those of the two
            ' separate roof accumulators.
            AllRoofsWUVO = New WeightedUValueObj("No roofs in project", Functions.WeightedUValueObjType.AllRoofs)

            JustWindowsWUVO = New WeightedUValueObj("No windows in project", Functions.WeightedUValueObjType.JustWindows)
            JustRoofWindowsWUVO = New WeightedUValueObj("No roof windows in project", Functions.WeightedUValueObjType.JustRoofWindows)


            ' The order of these Add calls fixes the order of the returned collection: walls,
            ' floors, pitched, flat, windows with roof windows, rooflights, the three door kinds,
            ' all roofs, windows only, roof windows only.
            wwusvo.Add(CurrWUVO)
            wwusvo.Add(FloorsWUVO)
            wwusvo.Add(PitchedRoofWUVO)
            wwusvo.Add(FlatRoofWUVO)

            wwusvo.Add(WindowsAndRoofLightsWUVO)
            wwusvo.Add(RooflightsWUVO)
            wwusvo.Add(PersonnelDoorsWUVO)
            wwusvo.Add(VehicaleAccessSimilarLargeDoorsWUVO)
            wwusvo.Add(HighUsageEntranceDoorsWUVO)
            wwusvo.Add(AllRoofsWUVO)

            wwusvo.Add(JustWindowsWUVO)
            wwusvo.Add(JustRoofWindowsWUVO)

            ' Accumulators span all source sets, so totals are building-wide. The pane-to-frame
            ' lookup below only searches the current set, so a pane and frame split across two
            ' sets are never paired.
            For Each SS As SourceSet In SourceSets

                For Each doc As BuildingElement In SS.BuildingElements

                    ' Element types with no matching Case are skipped and contribute to no
                    ' accumulator.
                    Select Case doc.BEType

                        Case BuildingElementType.ExternalWalls
                            ' For walls, floors and roofs the totals and extremes are kept inside
                            ' AddBEData rather than inline as for glazing and doors.
                            CurrWUVO.AddBEData(doc)

                        Case BuildingElementType.ExposedAndGroundFloors
                            FloorsWUVO.AddBEData(doc)

                        Case BuildingElementType.PitchedRoof

                            ' A pitched roof is counted twice, once in its own accumulator and
                            ' once in the all-roofs accumulator; flat roofs below do the same.
                            PitchedRoofWUVO.AddBEData(doc)

                            'Add to AllRoofsWUVO as well
                            AllRoofsWUVO.AddBEData(doc)

                        Case BuildingElementType.FlatRoof

                            FlatRoofWUVO.AddBEData(doc)

                            'Add to AllRoofsWUVO as well
                            AllRoofsWUVO.AddBEData(doc)

                        Case BuildingElementType.RoofWindows

                            ' Selects pane elements: the name must end in exactly "-pane" and must
                            ' not be the literal "Null". VB's And evaluates every operand, but
                            ' Right returns the whole string when it is shorter than the requested
                            ' length, so short names do not throw here.
                            If doc.Name <> "Null" And Right(doc.Name, 6) <> "-frame" And Right(doc.Name, 5) = "-pane" Then
                                ' Strips the five-character "-pane" suffix to get the base name,
                                ' for example "RW1-pane" becomes "RW1". The base name is used both
                                ' to find the frame and as the surface name recorded for max and
                                ' min.
                                Dim roofWindowName As String = Left(doc.Name, doc.Name.Length - 5)

                                'Find the frame
                                Dim foundMatchingFrame As Boolean = False
                                ' Linear scan of the whole current source set for "<base>-frame",
                                ' whatever that element's type. Each pane rescans the set, so cost
                                ' grows with the square of the element count.
                                For Each d As BuildingElement In SS.BuildingElements
                                    If d.Name = roofWindowName & "-frame" Then
                                        foundMatchingFrame = True
                                        Dim framePane As BuildingElement = d
                                        'Combine the U-values and add them
                                        'Firstly calculate total area and weightedUvalue
                                        Dim totalArea As Double = doc.Area + d.Area
                                        ' Area-weighted combination of pane and frame. Example: a
                                        ' pane of 2.0 m² at 1.2 and a frame of 0.5 m² at 2.0 give
                                        ' (2.4 + 1.0) / 2.5 = 1.36. Only this combined value feeds
                                        ' max and min; the running totals below still use the pane
                                        ' alone.
                                        Dim weightedUvalue As Double = ((doc.UValue * doc.Area) + (framePane.UValue * d.Area)) / totalArea
                                        ' The comparison is strict, so when two surfaces tie on
                                        ' U-value the first one seen keeps the max name.
                                        If WindowsAndRoofLightsWUVO.MaxUValue < weightedUvalue Then
                                            WindowsAndRoofLightsWUVO.MaxUValue = weightedUvalue
                                            WindowsAndRoofLightsWUVO.MaxSurfName = roofWindowName
                                        End If
                                        If JustRoofWindowsWUVO.MaxUValue < weightedUvalue Then
                                            JustRoofWindowsWUVO.MaxUValue = weightedUvalue
                                            JustRoofWindowsWUVO.MaxSurfName = roofWindowName
                                        End If
                                        ' A MinUValue of 0 is treated as not yet set, so whatever
                                        ' value arrives replaces it. Only the combined
                                        ' windows-and-roof-windows accumulator tracks a minimum
                                        ' here; the roof-windows-only accumulator gets a maximum
                                        ' only.
                                        If WindowsAndRoofLightsWUVO.MinUValue > weightedUvalue OrElse WindowsAndRoofLightsWUVO.MinUValue = 0 Then
                                            WindowsAndRoofLightsWUVO.MinUValue = weightedUvalue
                                            WindowsAndRoofLightsWUVO.MinSurfName = roofWindowName
                                        End If

                                        ' Stops at the first matching frame, so if several
                                        ' elements share the frame name only the earliest in the
                                        ' set is used.
                                        Exit For

                                    End If
                                Next

                                'flag it if no matching frame was found
                                If foundMatchingFrame = False Then
                                    ' With no partner frame, the pane's own U-value stands for the
                                    ' whole unit, still recorded under the stripped base name.
                                    If WindowsAndRoofLightsWUVO.MaxUValue < doc.UValue Then
                                        WindowsAndRoofLightsWUVO.MaxUValue = doc.UValue
                                        WindowsAndRoofLightsWUVO.MaxSurfName = roofWindowName
                                    End If
                                    If JustRoofWindowsWUVO.MaxUValue < doc.UValue Then
                                        JustRoofWindowsWUVO.MaxUValue = doc.UValue
                                        JustRoofWindowsWUVO.MaxSurfName = roofWindowName
                                    End If
                                    If WindowsAndRoofLightsWUVO.MinUValue > doc.UValue OrElse WindowsAndRoofLightsWUVO.MinUValue = 0 Then
                                        WindowsAndRoofLightsWUVO.MinUValue = doc.UValue
                                        WindowsAndRoofLightsWUVO.MinSurfName = roofWindowName
                                    End If
                                End If

                            End If

                            ' Stand-alone elements with neither suffix use their own U-value and
                            ' full name. Elements ending in "-frame" never reach max or min
                            ' directly; they only count through a pane that names them.
                            If doc.Name <> "Null" And Right(doc.Name, 6) <> "-frame" And Right(doc.Name, 5) <> "-pane" Then
                                If WindowsAndRoofLightsWUVO.MaxUValue < doc.UValue Then
                                    WindowsAndRoofLightsWUVO.MaxUValue = doc.UValue
                                    WindowsAndRoofLightsWUVO.MaxSurfName = doc.Name
                                End If
                                If JustRoofWindowsWUVO.MaxUValue < doc.UValue Then
                                    JustRoofWindowsWUVO.MaxUValue = doc.UValue
                                    JustRoofWindowsWUVO.MaxSurfName = doc.Name
                                End If
                                If WindowsAndRoofLightsWUVO.MinUValue > doc.UValue OrElse WindowsAndRoofLightsWUVO.MinUValue = 0 Then
                                    WindowsAndRoofLightsWUVO.MinUValue = doc.UValue
                                    WindowsAndRoofLightsWUVO.MinSurfName = doc.Name
                                End If
                            End If

                            ' Every element reaching this case adds to the totals, including
                            ' "-frame" and "Null" ones. Example: 2.0 m² at 1.2 followed by 0.5 m²
                            ' at 2.0 gives TotalArea 2.5 and TotalWeightedUValue 3.4.
                            WindowsAndRoofLightsWUVO.TotalArea = WindowsAndRoofLightsWUVO.TotalArea + doc.Area
                            WindowsAndRoofLightsWUVO.TotalWeightedUValue = WindowsAndRoofLightsWUVO.TotalWeightedUValue + (doc.UValue * doc.Area)
                            ' Recomputed after every element so it is always current; with the
                            ' totals above it becomes 3.4 / 2.5 = 1.36. The fields are Double, so
                            ' a zero total area gives NaN here rather than an exception.
                            WindowsAndRoofLightsWUVO.WeightedUValue = WindowsAndRoofLightsWUVO.TotalWeightedUValue / WindowsAndRoofLightsWUVO.TotalArea

                            ' Same totals kept separately for roof windows alone, so this
                            ' accumulator excludes vertical windows and curtain walling.
                            JustRoofWindowsWUVO.TotalArea = JustRoofWindowsWUVO.TotalArea + doc.Area
                            JustRoofWindowsWUVO.TotalWeightedUValue = JustRoofWindowsWUVO.TotalWeightedUValue + (doc.UValue * doc.Area)
                            JustRoofWindowsWUVO.WeightedUValue = JustRoofWindowsWUVO.TotalWeightedUValue / JustRoofWindowsWUVO.TotalArea


                        ' Curtain walling and windows share one branch. They feed both the
                        ' combined glazing accumulator and the windows-only accumulator, mirroring
                        ' the roof-window branch above.
                        Case BuildingElementType.CurtainWalling, BuildingElementType.Windows

                            'Special case where windows are divided into the pane and frame constituents and need to be combined
                            If doc.Name <> "Null" And Right(doc.Name, 6) <> "-frame" And Right(doc.Name, 5) = "-pane" Then
                                ' Base name without "-pane", used for the frame lookup and as the
                                ' reported surface name.
                                Dim windowName As String = Left(doc.Name, doc.Name.Length - 5)

                                'Find the frame
                                Dim foundMatchingFrame As Boolean = False
                                ' Searches only the current source set; the first element named
                                ' "<base>-frame" wins.
                                For Each d As BuildingElement In SS.BuildingElements
                                    If d.Name = windowName & "-frame" Then
                                        foundMatchingFrame = True
                                        Dim framePane As BuildingElement = d
                                        'Combine the U-values and add them
                                        'Firstly calculate total area and weightedUvalue
                                        Dim totalArea As Double = doc.Area + d.Area
                                        ' Same pane and frame area weighting as for roof windows.
                                        ' The result affects only max and min, not the area
                                        ' totals.
                                        Dim weightedUvalue As Double = ((doc.UValue * doc.Area) + (framePane.UValue * d.Area)) / totalArea
                                        If WindowsAndRoofLightsWUVO.MaxUValue < weightedUvalue Then
                                            WindowsAndRoofLightsWUVO.MaxUValue = weightedUvalue
                                            WindowsAndRoofLightsWUVO.MaxSurfName = windowName
                                        End If
                                        If JustWindowsWUVO.MaxUValue < weightedUvalue Then
                                            JustWindowsWUVO.MaxUValue = weightedUvalue
                                            JustWindowsWUVO.MaxSurfName = windowName
                                        End If
                                        ' The 0-as-unset rule applies again. The windows-only
                                        ' accumulator records no minimum in this branch.
                                        If WindowsAndRoofLightsWUVO.MinUValue > weightedUvalue OrElse WindowsAndRoofLightsWUVO.MinUValue = 0 Then
                                            WindowsAndRoofLightsWUVO.MinUValue = weightedUvalue
                                            WindowsAndRoofLightsWUVO.MinSurfName = windowName
                                        End If

                                        Exit For

                                    End If
                                Next

                                'Flag it if no matching frame is found
                                If foundMatchingFrame = False Then
                                    ' Unpaired pane: its own U-value is used under the base name.
                                    If WindowsAndRoofLightsWUVO.MaxUValue < doc.UValue Then
                                        WindowsAndRoofLightsWUVO.MaxUValue = doc.UValue
                                        WindowsAndRoofLightsWUVO.MaxSurfName = windowName
                                    End If
                                    If JustWindowsWUVO.MaxUValue < doc.UValue Then
                                        JustWindowsWUVO.MaxUValue = doc.UValue
                                        JustWindowsWUVO.MaxSurfName = windowName
                                    End If
                                    If WindowsAndRoofLightsWUVO.MinUValue > doc.UValue OrElse WindowsAndRoofLightsWUVO.MinUValue = 0 Then
                                        WindowsAndRoofLightsWUVO.MinUValue = doc.UValue
                                        WindowsAndRoofLightsWUVO.MinSurfName = windowName
                                    End If
                                End If

                            End If

                            ' Elements without a pane or frame suffix are judged on their own
                            ' U-value and full name.
                            If doc.Name <> "Null" And Right(doc.Name, 6) <> "-frame" And Right(doc.Name, 5) <> "-pane" Then
                                If WindowsAndRoofLightsWUVO.MaxUValue < doc.UValue Then
                                    WindowsAndRoofLightsWUVO.MaxUValue = doc.UValue
                                    WindowsAndRoofLightsWUVO.MaxSurfName = doc.Name
                                End If
                                If JustWindowsWUVO.MaxUValue < doc.UValue Then
                                    JustWindowsWUVO.MaxUValue = doc.UValue
                                    JustWindowsWUVO.MaxSurfName = doc.Name
                                End If
                                If WindowsAndRoofLightsWUVO.MinUValue > doc.UValue OrElse WindowsAndRoofLightsWUVO.MinUValue = 0 Then
                                    WindowsAndRoofLightsWUVO.MinUValue = doc.UValue
                                    WindowsAndRoofLightsWUVO.MinSurfName = doc.Name
                                End If
                            End If

                            ' All elements in this branch, frames included, add their own area and
                            ' U times area, and the weighted value is refreshed.
                            WindowsAndRoofLightsWUVO.TotalArea = WindowsAndRoofLightsWUVO.TotalArea + doc.Area
                            WindowsAndRoofLightsWUVO.TotalWeightedUValue = WindowsAndRoofLightsWUVO.TotalWeightedUValue + (doc.UValue * doc.Area)
                            WindowsAndRoofLightsWUVO.WeightedUValue = WindowsAndRoofLightsWUVO.TotalWeightedUValue / WindowsAndRoofLightsWUVO.TotalArea

                            'Calculate the Windows U-value
                            JustWindowsWUVO.TotalArea = JustWindowsWUVO.TotalArea + doc.Area
                            JustWindowsWUVO.TotalWeightedUValue = JustWindowsWUVO.TotalWeightedUValue + (doc.UValue * doc.Area)
                            JustWindowsWUVO.WeightedUValue = JustWindowsWUVO.TotalWeightedUValue / JustWindowsWUVO.TotalArea

                        ' Rooflights feed only their own accumulator, not the combined
                        ' windows-and-roof-windows one. Unlike the glazing branches, this
                        ' accumulator tracks both maximum and minimum.
                        Case BuildingElementType.Rooflights

                            'Special case where rooflights are divided into the pane and frame constituents and need to be combined
                            If doc.Name <> "Null" And Right(doc.Name, 6) <> "-frame" And Right(doc.Name, 5) = "-pane" Then
                                ' Strips "-pane" as in the other branches; for example "RL3-pane"
                                ' becomes "RL3".
                                Dim rooflightName As String = Left(doc.Name, doc.Name.Length - 5)

                                'Find the frame
                                Dim foundMatchingFrame As Boolean = False
                                For Each d As BuildingElement In SS.BuildingElements
                                    If d.Name = rooflightName & "-frame" Then
                                        foundMatchingFrame = True
                                        Dim framePane As BuildingElement = d
                                        'Combine the U-values and add them
                                        'Firstly calculate total area and weightedUvalue
                                        Dim totalArea As Double = doc.Area + d.Area
                                        ' Combined pane-and-frame U-value. Example: 1.5 m² at 1.6
                                        ' and 0.3 m² at 2.2 give (2.4 + 0.66) / 1.8 = 1.7.
                                        Dim weightedUvalue As Double = ((doc.UValue * doc.Area) + (framePane.UValue * d.Area)) / totalArea
                                        If RooflightsWUVO.MaxUValue < weightedUvalue Then
                                            RooflightsWUVO.MaxUValue = weightedUvalue
                                            RooflightsWUVO.MaxSurfName = rooflightName
                                        End If
                                        ' A MinUValue of 0 counts as unset, so the first candidate
                                        ' always takes the minimum.
                                        If RooflightsWUVO.MinUValue > weightedUvalue OrElse RooflightsWUVO.MinUValue = 0 Then
                                            RooflightsWUVO.MinUValue = weightedUvalue
                                            RooflightsWUVO.MinSurfName = rooflightName
                                        End If

                                        Exit For

                                    End If
                                Next

                                ' No frame found in this source set: the pane alone sets max and
                                ' min under the base name.
                                If foundMatchingFrame = False Then
                                    If RooflightsWUVO.MaxUValue < doc.UValue Then
                                        RooflightsWUVO.MaxUValue = doc.UValue
                                        RooflightsWUVO.MaxSurfName = rooflightName
                                    End If
                                    If RooflightsWUVO.MinUValue > doc.UValue OrElse RooflightsWUVO.MinUValue = 0 Then
                                        RooflightsWUVO.MinUValue = doc.UValue
                                        RooflightsWUVO.MinSurfName = rooflightName
                                    End If
                                End If

                            End If

                            ' Non-split rooflights use their own U-value and full name.
                            If doc.Name <> "Null" And Right(doc.Name, 6) <> "-frame" And Right(doc.Name, 5) <> "-pane" Then
                                If RooflightsWUVO.MaxUValue < doc.UValue Then
                                    RooflightsWUVO.MaxUValue = doc.UValue
                                    RooflightsWUVO.MaxSurfName = doc.Name
                                End If
                                If RooflightsWUVO.MinUValue > doc.UValue OrElse RooflightsWUVO.MinUValue = 0 Then
                                    RooflightsWUVO.MinUValue = doc.UValue
                                    RooflightsWUVO.MinSurfName = doc.Name
                                End If
                            End If

                            ' Running area-weighted totals include every rooflight element, frames
                            ' and "Null" ones alike.
                            RooflightsWUVO.TotalArea = RooflightsWUVO.TotalArea + doc.Area
                            RooflightsWUVO.TotalWeightedUValue = RooflightsWUVO.TotalWeightedUValue + (doc.UValue * doc.Area)
                            RooflightsWUVO.WeightedUValue = RooflightsWUVO.TotalWeightedUValue / RooflightsWUVO.TotalArea


                        ' Personnel doors follow the same pane and frame pattern and feed only
                        ' their own accumulator.
                        Case BuildingElementType.PedestrianDoors

                            'Special case where doors are divided into the pane and frame constituents and need to be combined

                            If doc.Name <> "Null" And Right(doc.Name, 6) <> "-frame" And Right(doc.Name, 5) = "-pane" Then
                                ' Len gives the same result as .Length here, because the name is
                                ' known to end in "-pane" and so is not Nothing.
                                Dim doorName As String = Left(doc.Name, Len(doc.Name) - 5)

                                'Find the frame
                                Dim foundMatchingFrame As Boolean = False
                                For Each d As BuildingElement In SS.BuildingElements
                                    If d.Name = doorName & "-frame" Then
                                        foundMatchingFrame = True
                                        Dim framePane As BuildingElement = d
                                        'Combine the U-values and add them
                                        'Firstly calculate total area and weightedUvalue
                                        Dim totalArea As Double = doc.Area + framePane.Area
                                        ' Area-weighted door U-value. Example: a 1.6 m² leaf at
                                        ' 1.8 with a 0.4 m² frame at 2.5 gives (2.88 + 1.0) / 2.0
                                        ' = 1.94.
                                        Dim weightedUvalue As Double = ((doc.UValue * doc.Area) + (framePane.UValue * framePane.Area)) / totalArea
                                        If PersonnelDoorsWUVO.MaxUValue < weightedUvalue Then
                                            PersonnelDoorsWUVO.MaxUValue = weightedUvalue
                                            PersonnelDoorsWUVO.MaxSurfName = doorName
                                        End If
                                        ' Zero means no minimum recorded yet, so it is replaced.
                                        If PersonnelDoorsWUVO.MinUValue > weightedUvalue OrElse PersonnelDoorsWUVO.MinUValue = 0 Then
                                            PersonnelDoorsWUVO.MinUValue = weightedUvalue
                                            PersonnelDoorsWUVO.MinSurfName = doorName
                                        End If

                                        Exit For

                                    End If
                                Next

                                ' Unmatched door pane: its own U-value is used, named by the base
                                ' name.
                                If foundMatchingFrame = False Then
                                    If PersonnelDoorsWUVO.MaxUValue < doc.UValue Then
                                        PersonnelDoorsWUVO.MaxUValue = doc.UValue
                                        PersonnelDoorsWUVO.MaxSurfName = doorName
                                    End If
                                    If PersonnelDoorsWUVO.MinUValue > doc.UValue OrElse PersonnelDoorsWUVO.MinUValue = 0 Then
                                        PersonnelDoorsWUVO.MinUValue = doc.UValue
                                        PersonnelDoorsWUVO.MinSurfName = doorName
                                    End If
                                End If

                            End If

                            ' Doors not split into pane and frame use their own values.
                            If doc.Name <> "Null" And Right(doc.Name, 6) <> "-frame" And Right(doc.Name, 5) <> "-pane" Then
                                If PersonnelDoorsWUVO.MaxUValue < doc.UValue Then
                                    PersonnelDoorsWUVO.MaxUValue = doc.UValue
                                    PersonnelDoorsWUVO.MaxSurfName = doc.Name
                                End If
                                If PersonnelDoorsWUVO.MinUValue > doc.UValue OrElse PersonnelDoorsWUVO.MinUValue = 0 Then
                                    PersonnelDoorsWUVO.MinUValue = doc.UValue
                                    PersonnelDoorsWUVO.MinSurfName = doc.Name
                                End If
                            End If

                            ' Totals take the pane or frame element's own area and U-value, not
                            ' the combined figure computed above.
                            PersonnelDoorsWUVO.TotalArea = PersonnelDoorsWUVO.TotalArea + doc.Area
                            PersonnelDoorsWUVO.TotalWeightedUValue = PersonnelDoorsWUVO.TotalWeightedUValue + (doc.UValue * doc.Area)
                            PersonnelDoorsWUVO.WeightedUValue = PersonnelDoorsWUVO.TotalWeightedUValue / PersonnelDoorsWUVO.TotalArea


                        ' Vehicle access doors use the same pairing logic and a dedicated
                        ' accumulator.
                        Case BuildingElementType.VehicleAccessDoors

                            'Special case where doors are divided into the pane and frame constituents and need to be combined

                            If doc.Name <> "Null" And Right(doc.Name, 6) <> "-frame" And Right(doc.Name, 5) = "-pane" Then
                                ' Drops the five-character "-pane" suffix to form the door's base
                                ' name.
                                Dim doorName As String = Left(doc.Name, Len(doc.Name) - 5)

                                'Find the frame
                                Dim foundMatchingFrame As Boolean = False
                                For Each d As BuildingElement In SS.BuildingElements
                                    If d.Name = doorName & "-frame" Then
                                        foundMatchingFrame = True
                                        Dim framePane As BuildingElement = d
                                        'Combine the U-values and add them
                                        'Firstly calculate total area and weightedUvalue
                                        Dim totalArea As Double = doc.Area + framePane.Area
                                        ' Combined door U-value weighted by pane and frame areas;
                                        ' only max and min use it.
                                        Dim weightedUvalue As Double = ((doc.UValue * doc.Area) + (framePane.UValue * framePane.Area)) / totalArea
                                        If VehicaleAccessSimilarLargeDoorsWUVO.MaxUValue < weightedUvalue Then
                                            VehicaleAccessSimilarLargeDoorsWUVO.MaxUValue = weightedUvalue
                                            VehicaleAccessSimilarLargeDoorsWUVO.MaxSurfName = doorName
                                        End If
                                        ' The 0-as-unset rule again.
                                        If VehicaleAccessSimilarLargeDoorsWUVO.MinUValue > weightedUvalue OrElse VehicaleAccessSimilarLargeDoorsWUVO.MinUValue = 0 Then
                                            VehicaleAccessSimilarLargeDoorsWUVO.MinUValue = weightedUvalue
                                            VehicaleAccessSimilarLargeDoorsWUVO.MinSurfName = doorName
                                        End If

                                        Exit For

                                    End If
                                Next

                                ' Pane with no frame in this source set: its own U-value stands in
                                ' for the door.
                                If foundMatchingFrame = False Then
                                    If VehicaleAccessSimilarLargeDoorsWUVO.MaxUValue < doc.UValue Then
                                        VehicaleAccessSimilarLargeDoorsWUVO.MaxUValue = doc.UValue
                                        VehicaleAccessSimilarLargeDoorsWUVO.MaxSurfName = doorName
                                    End If
                                    If VehicaleAccessSimilarLargeDoorsWUVO.MinUValue > doc.UValue OrElse VehicaleAccessSimilarLargeDoorsWUVO.MinUValue = 0 Then
                                        VehicaleAccessSimilarLargeDoorsWUVO.MinUValue = doc.UValue
                                        VehicaleAccessSimilarLargeDoorsWUVO.MinSurfName = doorName
                                    End If
                                End If

                            End If

                            ' Doors with neither suffix are ranked on their own U-value.
                            If doc.Name <> "Null" And Right(doc.Name, 6) <> "-frame" And Right(doc.Name, 5) <> "-pane" Then
                                If VehicaleAccessSimilarLargeDoorsWUVO.MaxUValue < doc.UValue Then
                                    VehicaleAccessSimilarLargeDoorsWUVO.MaxUValue = doc.UValue
                                    VehicaleAccessSimilarLargeDoorsWUVO.MaxSurfName = doc.Name
                                End If
                                If VehicaleAccessSimilarLargeDoorsWUVO.MinUValue > doc.UValue OrElse VehicaleAccessSimilarLargeDoorsWUVO.MinUValue = 0 Then
                                    VehicaleAccessSimilarLargeDoorsWUVO.MinUValue = doc.UValue
                                    VehicaleAccessSimilarLargeDoorsWUVO.MinSurfName = doc.Name
                                End If
                            End If

                            ' Every vehicle door element, including frames, adds to the running
                            ' area-weighted totals.
                            VehicaleAccessSimilarLargeDoorsWUVO.TotalArea = VehicaleAccessSimilarLargeDoorsWUVO.TotalArea + doc.Area
                            VehicaleAccessSimilarLargeDoorsWUVO.TotalWeightedUValue = VehicaleAccessSimilarLargeDoorsWUVO.TotalWeightedUValue + (doc.UValue * doc.Area)
                            VehicaleAccessSimilarLargeDoorsWUVO.WeightedUValue = VehicaleAccessSimilarLargeDoorsWUVO.TotalWeightedUValue / VehicaleAccessSimilarLargeDoorsWUVO.TotalArea


                        ' High usage entrance doors repeat the same logic with their own
                        ' accumulator.
                        Case BuildingElementType.HighUsageEntranceDoors

                            'Special case where doors are divided into the pane and frame constituents and need to be combined
                            If doc.Name <> "Null" And Right(doc.Name, 6) <> "-frame" And Right(doc.Name, 5) = "-pane" Then
                                ' Base name for the frame lookup and for reporting.
                                Dim doorName As String = Left(doc.Name, Len(doc.Name) - 5)

                                'Find the frame
                                Dim foundMatchingFrame As Boolean = False
                                For Each d As BuildingElement In SS.BuildingElements
                                    If d.Name = doorName & "-frame" Then
                                        foundMatchingFrame = True
                                        Dim framePane As BuildingElement = d
                                        'Combine the U-values and add them
                                        'Firstly calculate total area and weightedUvalue
                                        Dim totalArea As Double = doc.Area + framePane.Area
                                        ' Weighted combination of pane and frame by area for max
                                        ' and min ranking.
                                        Dim weightedUvalue As Double = ((doc.UValue * doc.Area) + (framePane.UValue * framePane.Area)) / totalArea
                                        If HighUsageEntranceDoorsWUVO.MaxUValue < weightedUvalue Then
                                            HighUsageEntranceDoorsWUVO.MaxUValue = weightedUvalue
                                            HighUsageEntranceDoorsWUVO.MaxSurfName = doorName
                                        End If
                                        ' A zero minimum is treated as unset.
                                        If HighUsageEntranceDoorsWUVO.MinUValue > weightedUvalue OrElse HighUsageEntranceDoorsWUVO.MinUValue = 0 Then
                                            HighUsageEntranceDoorsWUVO.MinUValue = weightedUvalue
                                            HighUsageEntranceDoorsWUVO.MinSurfName = doorName
                                        End If

                                        Exit For
                                    End If
                                Next

                                ' Falls back to the pane's own U-value when no frame is matched.
                                If foundMatchingFrame = False Then
                                    If HighUsageEntranceDoorsWUVO.MaxUValue < doc.UValue Then
                                        HighUsageEntranceDoorsWUVO.MaxUValue = doc.UValue
                                        HighUsageEntranceDoorsWUVO.MaxSurfName = doorName
                                    End If
                                    If HighUsageEntranceDoorsWUVO.MinUValue > doc.UValue OrElse HighUsageEntranceDoorsWUVO.MinUValue = 0 Then
                                        HighUsageEntranceDoorsWUVO.MinUValue = doc.UValue
                                        HighUsageEntranceDoorsWUVO.MinSurfName = doorName
                                    End If
                                End If

                            End If

                            ' Non-split entrance doors use their own value and full name.
                            If doc.Name <> "Null" And Right(doc.Name, 6) <> "-frame" And Right(doc.Name, 5) <> "-pane" Then
                                If HighUsageEntranceDoorsWUVO.MaxUValue < doc.UValue Then
                                    HighUsageEntranceDoorsWUVO.MaxUValue = doc.UValue
                                    HighUsageEntranceDoorsWUVO.MaxSurfName = doc.Name
                                End If
                                If HighUsageEntranceDoorsWUVO.MinUValue > doc.UValue OrElse HighUsageEntranceDoorsWUVO.MinUValue = 0 Then
                                    HighUsageEntranceDoorsWUVO.MinUValue = doc.UValue
                                    HighUsageEntranceDoorsWUVO.MinSurfName = doc.Name
                                End If
                            End If

                            ' Totals again use each element's own U-value and area, frames
                            ' included.
                            HighUsageEntranceDoorsWUVO.TotalArea = HighUsageEntranceDoorsWUVO.TotalArea + doc.Area
                            HighUsageEntranceDoorsWUVO.TotalWeightedUValue = HighUsageEntranceDoorsWUVO.TotalWeightedUValue + (doc.UValue * doc.Area)
                            HighUsageEntranceDoorsWUVO.WeightedUValue = HighUsageEntranceDoorsWUVO.TotalWeightedUValue / HighUsageEntranceDoorsWUVO.TotalArea

                    End Select
                Next

            Next

            ' Marks that accumulation has finished, so a failure reported from here on carries
            ' 2008.
            progInt = 2008
            ' Receives the full collection after every source set has been processed. The run is
            ' forwarded by reference, so any change the call makes to it reaches this method's
            ' caller.
            UpdateBRUKLCheck2(wwusvo, activeRun)

        Catch ex As Exception
            ' With no BackgroundWorker the error is shown directly with its stack trace. Otherwise
            ' only a code is sent, so the UI thread can decide how to present it.
            If bgw Is Nothing Then
                MsgBox("Error Occured: " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace, , "Error")
            Else
                ' Reports progress -10 with the stage marker as user state, so the worker's
                ' handler can tell a failure before accumulation ended (2007) from one at the
                ' check update (2008).
                bgw.ReportProgress(-10, progInt)
            End If
        End Try

        ' Returned on both the success and failure paths. After an exception it may be empty or
        ' hold accumulators that are only partly filled.
        Return wwusvo
    End Function

#End Region '2008 - limitations on ADF

#End Region 'Methods


#Region "Functions"

    ''' <summary>
    ''' Returns a multiplier starting at 1, reduced according to the project's ELEC_POWER_FACTOR
    ''' setting. Both tests compare the same property with different enum members, so at most one
    ''' applies. The possible results are 1, 0.99 or 0.975. Project, its BRUKLData and Check2 must
    ''' all be set, since they are dereferenced without checks.
    ''' </summary>
    Public Function CalcPowerFactionManagementFactor() As Double

        Dim powerFactor As Double = 1

        ' NoughtPointNinetoNoughtPointNineFive lowers the factor by 0.01, giving 0.99.
        If Me.Project.BRUKLData.Check2.ELEC_POWER_FACTOR = ElecPowerFraction.NoughtPointNinetoNoughtPointNineFive Then
            powerFactor = powerFactor - 0.01
        End If

        ' GreaterThanNoughtPointNineFive lowers it by 0.025, giving 0.975. Any other value leaves
        ' the factor at 1.
        If Me.Project.BRUKLData.Check2.ELEC_POWER_FACTOR = ElecPowerFraction.GreaterThanNoughtPointNineFive Then
            powerFactor = powerFactor - 0.025
        End If

        Return powerFactor

    End Function

#End Region 'Functions

End Class
