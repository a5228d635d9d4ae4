' Holds small record classes and calculations used by the regulation code, all nested in one
' module. HeatingGeneratorFuelType stores a generator's fuel source, SCoP figure, capacity and
' heat pump flags. It also supplies lookups that take their inputs only as arguments. SCoPLookup
' chooses a value from the lit flag, heating or hot water, heat pump kind and fuel, and passes
' district heating to a CO2-factor interpolation built on LinearInterpolation, while
' FuelSourceLookup maps a fuel onto a smaller set of fuel types. NotionalPlantDescription collects
' such generators with plant flags, and its isEqual calls HeatingGeneratorFuelType.isEqual on each
' generator. The other classes are value holders filled by their constructors or setters, plus a
' twelve-entry hours total and an error message that writes itself to XML.
Imports System.Collections.ObjectModel
Imports TPDx

Public Module HelperClasses

    Public Class UKBRDataError
        Implements IXmlSerialise

        ''' <summary>
        ''' Starts as an empty string, so a new error never holds Nothing for its message.
        ''' </summary>
        Public Property strMessage As String = ""

        ''' <summary>
        ''' Writes the message under the element name strMessage; renaming that string changes the
        ''' written XML but not the property.
        ''' </summary>
        Public Sub Serialise(node As TPDx.XmlWrapper) Implements IXmlSerialise.Serialise
            node.Serialise("strMessage", strMessage)
        End Sub
    End Class

    ''' <summary>
    ''' Keeps U-value figures for one group of surfaces; every number starts at 0, and the surface
    ''' names start empty unless the second constructor supplies a default name.
    ''' </summary>
    Public Class WeightedUValueObj

        Public Property Type As Functions.WeightedUValueObjType
        Public Property TotalArea As Double = 0
        Public Property TotalWeightedUValue As Double = 0
        Public Property WeightedUValue As Double = 0
        Public Property MaxUValue As Double = 0
        Public Property MaxSurfName As String = ""
        Public Property MinUValue As Double = 0
        Public Property MinSurfName As String = ""

        ''' <summary>
        ''' Leaves Type at its enum default and both surface names empty.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Seeds the maximum and minimum surface names with the same default, so both hold a name
        ''' before any surface is recorded, and records which group this object is for.
        ''' </summary>
        Public Sub New(_defName As String, _type As Functions.WeightedUValueObjType)
            MaxSurfName = _defName
            MinSurfName = _defName
            Type = _type
        End Sub

    End Class

    ''' <summary>
    ''' Plain holder of annual figures; the properties without an initializer also start at 0, since
    ''' a Double property defaults to 0.
    ''' </summary>
    Public Class UKBRAnnualSummary

        Public Property SBEMFans As Double
        Public Property SBEMPumps As Double

        Public Property AreaServed As Double
        Public Property AnnualAuxiliaryConsumption As Double = 0
        Public Property AnnualFanConsumption As Double = 0
        Public Property AnnualPumpConsumption As Double = 0

        Public Property AnnualCoolingConsumption As Double = 0
        Public Property AnnualHeatingConsumption As Double = 0
        Public Property AnnualCoolingDemand As Double = 0
        Public Property AnnualHeatingDemand As Double = 0
        Public Property CoolingGeneratorEfficiency As Double = 0
        Public Property HeatingGeneratorEfficiency As Double = 0
        Public Property SeasonalCoolingSystemEfficiency As Double
        Public Property SeasonalHeatingSystemEfficiency As Double

    End Class

    Public Class Sys_Heat_T_Hours

        ''' <summary>
        ''' Declared with upper bound 11, so it holds twelve entries; the constructor puts hours1 in
        ''' az(0) and hours12 in az(11).
        ''' </summary>
        Public az(11) As Integer

        ''' <summary>
        ''' Copies the twelve counts in argument order without checking them, so negative values are
        ''' stored as given.
        ''' </summary>
        Public Sub New(hours1 As Integer, hours2 As Integer, hours3 As Integer, hours4 As Integer, hours5 As Integer, hours6 As Integer, hours7 As Integer, hours8 As Integer, hours9 As Integer, hours10 As Integer, hours11 As Integer, hours12 As Integer)
            az(0) = hours1
            az(1) = hours2
            az(2) = hours3
            az(3) = hours4
            az(4) = hours5
            az(5) = hours6
            az(6) = hours7
            az(7) = hours8
            az(8) = hours9
            az(9) = hours10
            az(10) = hours11
            az(11) = hours12
        End Sub
        ''' <summary>
        ''' Sums every entry as an Integer; twelve entries of 100 give 1200.
        ''' </summary>
        Public Function GetAnnualHours() As Integer

            Dim totalHours As Integer = 0
            ' The bound 11 matches the array's upper index, so no entry is skipped.
            For i = 0 To 11
                totalHours = totalHours + az(i)
            Next
            Return totalHours

        End Function
    End Class

    ''' <summary>
    ''' Stores the two efficacy figures exactly as passed, with no range checks.
    ''' </summary>
    Public Class EfficacyData

        Public SLNLEfficacy As Double
        Public TLEfficacy As Double

        Public Sub New(SLNLEff As Double, TLEff As Double)
            SLNLEfficacy = SLNLEff
            TLEfficacy = TLEff
        End Sub
    End Class


    Public Class ActivityData

        Public isOfficeStorageSpace As Boolean
        Public isCorridororCirculation As Boolean
        Public PeopleDensity As Single
        Public DisplayLighting As Single
        Public isNotinNCM As Boolean
        Public isHEPADef As Boolean
        ''' <summary>
        ''' The initializer gives No_Lit, but the constructor always overwrites it with iTop.
        ''' </summary>
        Public TopLitSideLit As LitType = LitType.No_Lit
        Public bDimming As Boolean
        Public intSolarGainCheck As Integer

        ''' <summary>
        ''' iTop arrives as an Integer and is converted to LitType by value: 0 gives No_Lit, 1
        ''' Side_Lit and 2 Roof_Lit. The conversion does not check the range, so any other integer
        ''' is stored as an undeclared LitType value rather than rejected.
        ''' </summary>
        Public Sub New(bOff As Boolean, bCorr As Boolean, sPeo As Single, sDis As Single, bNCM As Boolean, bHEP As Boolean, iTop As Integer, bDim As Boolean, iSolarCheck As Integer)
            isOfficeStorageSpace = bOff
            isCorridororCirculation = bCorr
            PeopleDensity = sPeo
            DisplayLighting = sDis
            isNotinNCM = bNCM
            isHEPADef = bHEP
            TopLitSideLit = iTop
            bDimming = bDim
            intSolarGainCheck = iSolarCheck
        End Sub
    End Class

    ''' <summary>
    ''' Holds three benchmarks, each an aggregate figure paired with a facade width or an area,
    ''' stored as passed.
    ''' </summary>
    Public Class SolarLimitData

        Public Bnchmrk1Agg As Double
        Public Bnchmrk1FacadeWidth As Double
        Public Bnchmrk2Agg As Double
        Public Bnchmrk2Area As Double
        Public Bnchmrk3Agg As Double
        Public Bnchmrk3Area As Double


        ''' <summary>
        ''' The arguments map in pairs: B1Agg and B1Facade go to benchmark 1, then B2 and B3 each
        ''' with its area.
        ''' </summary>
        Public Sub New(B1Agg As Double, B1Facade As Double, B2Agg As Double, B2Area As Double, B3Agg As Double, B3Area As Double)
            Bnchmrk1Agg = B1Agg
            Bnchmrk1FacadeWidth = B1Facade
            Bnchmrk2Agg = B2Agg
            Bnchmrk2Area = B2Area
            Bnchmrk3Agg = B3Agg
            Bnchmrk3Area = B3Area

        End Sub
    End Class

    ''' <summary>
    ''' Describes one heating generator for notional plant comparison; the lookup methods below read
    ''' none of these properties and take all their inputs as arguments.
    ''' </summary>
    Public Class HeatingGeneratorFuelType

        Public Property notFuelSource As FuelSource
        Public Property notGeneratorSCoP As Double
        Public Property Capacity As Double
        Public Property ElectricHeatPump As Boolean
        Public Property NonElectricHeatPump As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Compares field by field and returns at the first difference: fuel type, then CO2 factor,
        ''' SCoP, capacity and both heat pump flags. The Double fields are compared exactly, with no
        ''' tolerance.
        ''' </summary>
        Public Function isEqual(genFuelType As HelperClasses.HeatingGeneratorFuelType) As Boolean

            If notFuelSource.Type <> genFuelType.notFuelSource.Type Then
                Return False
            ElseIf notFuelSource.CO2Factor <> genFuelType.notFuelSource.CO2Factor Then
                Return False
            ElseIf notGeneratorSCoP <> genFuelType.notGeneratorSCoP Then
                Return False
            ElseIf Capacity <> genFuelType.Capacity Then
                Return False
            ElseIf ElectricHeatPump <> genFuelType.ElectricHeatPump Then
                Return False
            ElseIf NonElectricHeatPump <> genFuelType.NonElectricHeatPump Then
                Return False
            Else
                Return True
            End If

        End Function

        ''' <summary>
        ''' Starts at 63 and narrows by tests in a fixed order: lit flag, space heating or hot
        ''' water, non-electric heat pump, electric heat pump, then fuel type. A non-electric heat
        ''' pump wins when both heat pump flags are set, and Biogas or any fuel type without a Case
        ''' keeps the starting 63 in every branch.
        ''' </summary>
        Public Function SCoPLookup(bNoLitSideLit As Boolean, bSpaceHeating As Boolean, bRadiant As Boolean, bElectricHeatPump As Boolean, bNonElectricHeatPump As Boolean, bDirectElectric As Boolean, sourceFuelSource As FuelSource) As Double

            Dim returnValue As Double = 63
            If bNoLitSideLit Then
                If bSpaceHeating Then
                    ' Heat pump flags are tested before the fuel, so a non-electric heat pump
                    ' gives 126 whatever its fuel.
                    If bNonElectricHeatPump Then
                        returnValue = 126
                    Else
                        If bElectricHeatPump Then
                            returnValue = 243
                        Else
                            Select Case sourceFuelSource.Type
                                Case tpdxEnums.FuelType.NaturalGas, tpdxEnums.FuelType.FuelOil, tpdxEnums.FuelType.LPG
                                    returnValue = 63
                                Case tpdxEnums.FuelType.Coal, tpdxEnums.FuelType.Wood, tpdxEnums.FuelType.Peat, tpdxEnums.FuelType.StandardCharcoal
                                    returnValue = 79.2
                                Case tpdxEnums.FuelType.Anthracite, tpdxEnums.FuelType.DualPurposeCoke, tpdxEnums.FuelType.HighGradeCoal
                                    returnValue = 79.2
                                Case tpdxEnums.FuelType.MineralWood
                                    returnValue = 79.2
                                Case tpdxEnums.FuelType.Biogas
                                Case tpdxEnums.FuelType.DistrictHeating
                                    ' Passes district heating to the CO2-factor interpolation; a
                                    ' factor of 0.175 gives 71.1.
                                    returnValue = DistrictHeatingHeatingSCopLookup(sourceFuelSource)
                            End Select
                        End If

                    End If
                Else
                    ' In the hot water branch the heat pump values are 133 and 256.5, and the gas
                    ' and oil group gives 66.5.
                    If bNonElectricHeatPump Then
                        returnValue = 133
                    Else
                        If bElectricHeatPump Then
                            returnValue = 256.5
                        Else
                            Select Case sourceFuelSource.Type
                                Case tpdxEnums.FuelType.NaturalGas, tpdxEnums.FuelType.FuelOil, tpdxEnums.FuelType.LPG
                                    returnValue = 66.5
                                Case tpdxEnums.FuelType.Coal, tpdxEnums.FuelType.Wood, tpdxEnums.FuelType.Peat, tpdxEnums.FuelType.StandardCharcoal
                                    returnValue = 83.6
                                Case tpdxEnums.FuelType.Anthracite, tpdxEnums.FuelType.DualPurposeCoke, tpdxEnums.FuelType.HighGradeCoal
                                    returnValue = 83.6
                                Case tpdxEnums.FuelType.MineralWood
                                    returnValue = 83.6
                                Case tpdxEnums.FuelType.Biogas
                                Case tpdxEnums.FuelType.DistrictHeating
                                    ' Uses the hot water interpolation, whose end values are 66.5
                                    ' and 83.6 instead of 63 and 79.2.
                                    returnValue = DistrictHeatingDHWSCopLookup(sourceFuelSource)
                            End Select
                        End If

                    End If
                End If
            Else
                If bSpaceHeating Then
                    If bNonElectricHeatPump Then
                        returnValue = 126
                    Else
                        If bElectricHeatPump Then
                            returnValue = 243
                        Else
                            Select Case sourceFuelSource.Type
                                Case tpdxEnums.FuelType.NaturalGas, tpdxEnums.FuelType.FuelOil, tpdxEnums.FuelType.LPG
                                    returnValue = 63
                                Case tpdxEnums.FuelType.Coal, tpdxEnums.FuelType.Wood, tpdxEnums.FuelType.Peat, tpdxEnums.FuelType.StandardCharcoal
                                    ' Only this branch reads bRadiant: for the solid fuel groups a
                                    ' radiant system gives 86 and any other gives 81, where the
                                    ' lit branch gives a flat 79.2.
                                    If bRadiant Then
                                        returnValue = 86
                                    Else
                                        returnValue = 81
                                    End If

                                Case tpdxEnums.FuelType.Anthracite, tpdxEnums.FuelType.DualPurposeCoke, tpdxEnums.FuelType.HighGradeCoal
                                    If bRadiant Then
                                        returnValue = 86
                                    Else
                                        returnValue = 81
                                    End If
                                Case tpdxEnums.FuelType.MineralWood
                                    If bRadiant Then
                                        returnValue = 86
                                    Else
                                        returnValue = 81
                                    End If
                                Case tpdxEnums.FuelType.Biogas
                                Case tpdxEnums.FuelType.DistrictHeating
                                    returnValue = DistrictHeatingHeatingSCopLookup(sourceFuelSource)
                            End Select
                        End If

                    End If
                Else
                    ' Makes the same checks as the space heating branch with ElseIf instead of a
                    ' nested If; the results are 133, 256.5, then 66.5 or 85.5 by fuel.
                    If bNonElectricHeatPump Then
                        returnValue = 133
                    ElseIf bElectricHeatPump Then
                        returnValue = 256.5
                    Else
                        Select Case sourceFuelSource.Type
                            Case tpdxEnums.FuelType.NaturalGas, tpdxEnums.FuelType.FuelOil, tpdxEnums.FuelType.LPG
                                returnValue = 66.5
                            Case tpdxEnums.FuelType.Coal, tpdxEnums.FuelType.Wood, tpdxEnums.FuelType.Peat, tpdxEnums.FuelType.StandardCharcoal
                                returnValue = 85.5
                            Case tpdxEnums.FuelType.Anthracite, tpdxEnums.FuelType.DualPurposeCoke, tpdxEnums.FuelType.HighGradeCoal
                                returnValue = 85.5
                            Case tpdxEnums.FuelType.MineralWood
                                returnValue = 85.5
                            Case tpdxEnums.FuelType.Biogas
                            Case tpdxEnums.FuelType.DistrictHeating
                                returnValue = DistrictHeatingDHWSCopLookup(sourceFuelSource)
                        End Select
                    End If

                End If
            End If

            Return returnValue
        End Function

        ''' <summary>
        ''' Builds a new FuelSource instead of returning the one passed in. Only Type is set, plus
        ''' CO2Factor for district heating, so every other member of the result is as a new
        ''' FuelSource has it.
        ''' </summary>
        Public Function FuelSourceLookup(fuelSource As FuelSource, bElectricHeatPump As Boolean, bDirectElectric As Boolean, bNonElectricHeatPump As Boolean) As FuelSource

            Dim bFuelSource As New FuelSource

            ' A non-electric heat pump keeps its fuel type, even for fuels that would otherwise
            ' map to Coal.
            If bNonElectricHeatPump Then
                bFuelSource.Type = fuelSource.Type
            Else
                Select Case fuelSource.Type
                    Case tpdxEnums.FuelType.Coal, tpdxEnums.FuelType.NaturalGas, tpdxEnums.FuelType.FuelOil, tpdxEnums.FuelType.LPG, tpdxEnums.FuelType.Wood, tpdxEnums.FuelType.Peat, tpdxEnums.FuelType.StandardCharcoal
                        bFuelSource.Type = fuelSource.Type
                    ' These three fuels map to Coal; Anthracite, for example, returns a FuelSource
                    ' of type Coal.
                    Case tpdxEnums.FuelType.Anthracite, tpdxEnums.FuelType.DualPurposeCoke, tpdxEnums.FuelType.HighGradeCoal
                        bFuelSource.Type = tpdxEnums.FuelType.Coal
                    ' MineralWood keeps its type only with an electric heat pump; otherwise it
                    ' becomes Coal.
                    Case tpdxEnums.FuelType.MineralWood
                        If bElectricHeatPump Then
                            bFuelSource.Type = tpdxEnums.FuelType.MineralWood
                        Else
                            bFuelSource.Type = tpdxEnums.FuelType.Coal
                        End If
                    ' Biogas, like any fuel type that no Case names, leaves Type as the new
                    ' FuelSource set it.
                    Case tpdxEnums.FuelType.Biogas
                    Case tpdxEnums.FuelType.DistrictHeating
                        bFuelSource.Type = tpdxEnums.FuelType.DistrictHeating
                        ' Only district heating carries its CO2 factor across, and the district
                        ' heating lookups read that factor.
                        bFuelSource.CO2Factor = fuelSource.CO2Factor
                End Select

            End If
            Return bFuelSource

        End Function

        ''' <summary>
        ''' Works only from CO2Factor: below 0.15 gives 63, 0.2 or more gives 79.2, and values
        ''' between them lie on a straight line, so 0.175 gives (0.025×79.2 + 0.025×63)/0.05 = 71.1,
        ''' rounded to three decimals.
        ''' </summary>
        Public Function DistrictHeatingHeatingSCopLookup(sourceFuelSource As FuelSource)

            Dim returnValue As Double = 63

            ' A factor of exactly 0.15 is not caught here and goes to the interpolation, which
            ' gives 63 at that point, so the result has no jump at either end.
            If sourceFuelSource.CO2Factor < 0.15 Then
                returnValue = 63
            ElseIf sourceFuelSource.CO2Factor >= 0.2 Then
                returnValue = 79.2
            Else
                returnValue = LinearInterpolation(0.15, 0.2, 63, 79.2, sourceFuelSource.CO2Factor)
            End If
            ' Every path is rounded, the constant ones included; Math.Round with a digit count
            ' rounds a midpoint to the even neighbour.
            returnValue = System.Math.Round(returnValue, 3)
            Return returnValue

        End Function

        ''' <summary>
        ''' Same scheme for hot water with end values 66.5 and 83.6; a factor of 0.175 gives
        ''' (0.025×83.6 + 0.025×66.5)/0.05 = 75.05.
        ''' </summary>
        Public Function DistrictHeatingDHWSCopLookup(sourceFuelSource As FuelSource)

            Dim returnValue As Double = 66.5

            If sourceFuelSource.CO2Factor < 0.15 Then
                returnValue = 66.5
            ElseIf sourceFuelSource.CO2Factor >= 0.2 Then
                returnValue = 83.6
            Else
                returnValue = LinearInterpolation(0.15, 0.2, 66.5, 83.6, sourceFuelSource.CO2Factor)
            End If
            returnValue = System.Math.Round(returnValue, 3)
            Return returnValue

        End Function

        ''' <summary>
        ''' Weighted form of the straight line through (x0, y0) and (x1, y1): x = x0 returns y0 and
        ''' x = x1 returns y1. x0 must differ from x1, or the Double division gives NaN or infinity,
        ''' and an x outside the range extrapolates.
        ''' </summary>
        Public Function LinearInterpolation(x0 As Double, x1 As Double, y0 As Double, y1 As Double, x As Double) As Double
            Return ((x - x0) * y1 + (x1 - x) * y0) / (x1 - x0)
        End Function
    End Class

    Public Class NotionalPlantDescription

        Public Property GUID As String
        Public Property NoLitSideLit As Boolean
        Public Property SpaceHeating As Boolean
        Public Property Radiant As Boolean
        Public Property DirectElectric As Boolean
        ''' <summary>
        ''' Created empty with the object, so isEqual can read Count without a Nothing check.
        ''' </summary>
        Public Property notGeneratorFuelTypeCol As Collection(Of HeatingGeneratorFuelType) = New Collection(Of HeatingGeneratorFuelType)

        ''' <summary>
        ''' Tests the scalar flags first and then the generator collections, returning False at the
        ''' first mismatch.
        ''' </summary>
        Public Function isEqual(notPlantDesc As HelperClasses.NotionalPlantDescription) As Boolean

            If SpaceHeating <> notPlantDesc.SpaceHeating Then
                Return False
            End If
            If DirectElectric <> notPlantDesc.DirectElectric Then
                Return False
            End If
            ' GUID is compared only for non-direct-electric plant, so two direct-electric
            ' descriptions match whatever their GUIDs.
            If Not DirectElectric Then
                ' Shared String.Equals is ordinal and case sensitive; it treats two Nothing GUIDs
                ' as equal and Nothing as unequal to any string.
                If Not String.Equals(GUID, notPlantDesc.GUID) Then
                    Return False
                End If
            End If
            If NoLitSideLit <> notPlantDesc.NoLitSideLit Then
                Return False
            End If
            If Radiant <> notPlantDesc.Radiant Then
                Return False
            End If

            ' The count check and the search below do not pair generators one to one: a collection
            ' holding generator A twice equals one holding A and B, because each A finds the other
            ' side's A. Order does not matter.
            If notGeneratorFuelTypeCol.Count <> notPlantDesc.notGeneratorFuelTypeCol.Count Then
                Return False
            End If
            For Each item In notGeneratorFuelTypeCol
                Dim bFound As Boolean = False
                For Each item2 In notPlantDesc.notGeneratorFuelTypeCol
                    If item.isEqual(item2) Then
                        bFound = True
                        Exit For
                    End If
                Next
                If Not bFound Then
                    Return False
                End If
            Next

            Return True
        End Function

    End Class

    Public Class ActivityArea

        Private Property activityID As Integer
        Public Property BRUKLData As Double

    End Class
End Module
