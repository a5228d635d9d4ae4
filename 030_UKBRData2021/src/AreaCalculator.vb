' Derives a building's floor-area figures from its zone source sets and its model, all in the
' constructor, after which every figure is read-only. Conditioned area comes from the model's
' zones and, divided by the storey count, gives the calculated foundation area. The source-set
' zones then feed the shell-and-core, total, top-lit and side-lit areas and a per-activity area
' table. FoundationArea returns either the calculated value or the supplied one, depending on the
' method passed in.
Imports TPDx2021

Public Class AreaCalculator

    Implements IAreaCalculator

    Public ReadOnly Property TotalFloorArea As Double = 0 Implements IAreaCalculator.TotalFloorArea
    Public ReadOnly Property SideLitNoLitArea As Double = 0 Implements IAreaCalculator.SideLitNoLitArea
    Public ReadOnly Property TopLitArea As Double = 0 Implements IAreaCalculator.TopLitArea
    Public ReadOnly Property ShellAndCoreFloorArea As Double = 0 Implements IAreaCalculator.ShellAndCoreFloorArea
    ''' <summary>
    ''' Indexed by activity ID minus 1000. Each entry holds the rounded areas of exported zones with
    ''' that activity, adjusted so the entries add up to the rounded total floor area.
    ''' </summary>
    Public ReadOnly Property ActivityAreaArray() As Double() = Nothing Implements IAreaCalculator.ActivityAreaArray

    Public ReadOnly Property NumberOfStoreys As Integer Implements IAreaCalculator.NumberOfStoreys
    Public ReadOnly Property FoundationAreaCalculationMethod As FoundationAreaMethod Implements IAreaCalculator.FoundationAreaCalculationMethod
    Public ReadOnly Property ConditionedArea As Double = 0 Implements IAreaCalculator.ConditionedArea
    Public ReadOnly Property RoofArea As Double = 0 Implements IAreaCalculator.RoofArea

    Private Property calculatedFoundationArea As Double = 0

    Private Property specifiedFoundationArea As Double = 0

    Public Sub New(ByVal sourceSets As IEnumerable(Of SourceSet), model As TPDx2021.Model,
                   ByVal areaOfFoundations As Double,
                   ByVal numOfStoreys As Integer, ByVal calculationMethod As FoundationAreaMethod)

        If sourceSets Is Nothing Then Throw New ArgumentNullException("sourceSets")
        If model Is Nothing Then Throw New ArgumentNullException("model")
        If areaOfFoundations < 0 Then Throw New ArgumentException(String.Format("{0} cannot be less than zero.", NameOf(areaOfFoundations)))
        If numOfStoreys < 0 Then Throw New ArgumentException(String.Format("{0} cannot be less than zero.", NameOf(numOfStoreys)))
        ' Zero storeys is rejected only for Calculate, because that method divides the conditioned
        ' area by the storey count.
        If numOfStoreys = 0 AndAlso calculationMethod = FoundationAreaMethod.Calculate Then Throw New ArgumentException(String.Format("{0} cannot be zero when the conditioned-area method is used.", NameOf(numOfStoreys)))

        _NumberOfStoreys = numOfStoreys
        specifiedFoundationArea = areaOfFoundations
        _FoundationAreaCalculationMethod = calculationMethod

        ' Any method other than Specify_Value or Calculate throws. Conditioned area counts each
        ' zone whose system is not ideal loads, multiplied by that system's multiplicity.
        If calculationMethod = FoundationAreaMethod.Specify_Value OrElse calculationMethod = FoundationAreaMethod.Calculate Then
            _ConditionedArea = 0
            For Each z As TPDx2021.Zone In model.Zones
                If z.System IsNot Nothing AndAlso z.System.Type <> tpdxEnums.SystemType.sysIdealLoads Then
                    _ConditionedArea += z.Area * z.System.Multiplicity
                End If
            Next
            calculatedFoundationArea = ConditionedArea / numOfStoreys
        Else
            Throw New ArgumentException
        End If

        ' ReDim takes an upper bound, so the array has NoOfActivites + 1 entries.
        ReDim _ActivityAreaArray(CType(Project.NoOfActivites, Integer))

        Dim NoOfDups As Integer = 1
        Dim ZoneArea As Double = 1
        Dim AreaSum As Double = 0
        For Each SourceSet As SourceSet In sourceSets
            ' Roof area is summed for every source set, whether or not any of its zones pass the
            ' filters below.
            _RoofArea += SourceSet.RoofArea
            For Each z In SourceSet.Zones
                ' Activity IDs 1000 to 1320 map to indices 0 to 320. The system comes from the
                ' model zone with the same GUID, while the area comes from the source-set zone.
                If z.ActivityID >= 1000 And z.ActivityID <= 1320 Then
                    Dim zoneSystem = model.ZoneByGUID(z.GUID).System
                    If zoneSystem IsNot Nothing Then
                        '23/2/10 do not calculate ventilation requirements or energy demand for spaces  
                        'that have dynamic  source sets or are served by an hvac system which is exluded from TPD 
                        'exports 
                        NoOfDups = zoneSystem.Multiplicity

                        ZoneArea = z.Area * NoOfDups
                        ' Shell-and-core area includes zones whose system is excluded from export;
                        ' the total, lit and activity areas do not.
                        _ShellAndCoreFloorArea += ZoneArea
                        If Not zoneSystem.ExcludeFromExport Then
                            _TotalFloorArea += ZoneArea
                            If z.TopLitSideLit = LitType.Roof_Lit Then
                                _TopLitArea += ZoneArea
                            Else
                                _SideLitNoLitArea += ZoneArea
                            End If
                            ActivityAreaArray(z.ActivityID - 1000) += Math.Round(ZoneArea)
                            AreaSum += Math.Round(ZoneArea)
                        End If
                    End If
                End If
            Next
        Next
        'Complete kludge for TPD to ensure the area results are consistent with the "Area Occupancy Analysis Report"
        Dim Diff As Double = Math.Round(TotalFloorArea) - AreaSum
        ' Each zone is rounded before being added, so the pieces can drift from the total. For
        ' example, two exported zones of 10.4 give AreaSum 10 + 10 = 20, while 20.8 rounds to 21,
        ' so Diff is 1; Diff can also be negative.
        If Diff <> 0 Then 'Add the missing area to the column with the largest area
            Dim Max As Double = 0
            Dim MaxCol As Integer = 0
            For i As Integer = 0 To CInt(Project.NoOfActivites)
                ' The strict comparison keeps the first entry on a tie. If no entry is positive,
                ' index 0 takes the difference.
                If ActivityAreaArray(i) > 0 AndAlso ActivityAreaArray(i) > Max Then
                    Max = ActivityAreaArray(i)
                    MaxCol = i
                End If
            Next
            ActivityAreaArray(MaxCol) += Diff
        End If

    End Sub

    Public ReadOnly Property FoundationArea As Double Implements IAreaCalculator.FoundationArea
        Get
            Dim areaToUse As Double
            ' The constructor rejects every other method, so Else means Specify_Value and returns
            ' the caller's area.
            If FoundationAreaCalculationMethod = FoundationAreaMethod.Calculate Then
                areaToUse = calculatedFoundationArea
            Else
                areaToUse = specifiedFoundationArea
            End If

            Return areaToUse
        End Get
    End Property
End Class
