' Shared data classes, lookup rules and enums for regulation calculations across England, Scotland
' and Wales. Most classes only carry values set positionally by constructors or through
' properties: solar benchmark limits, per-activity settings, twelve hour counts with an annual
' total, lighting efficacies, annual energy totals, running U-value statistics and an error
' message written out through XmlWrapper. HeatingGeneratorFuelType carries the logic: SCoPLookup
' walks country, lit flag, space-heating flag, heat-pump kind and fuel type to pick a value, and
' FuelSourceLookup turns an actual fuel source into a new one, clamping the district heating CO2
' factor through a private helper. NotionalPlantDescription.isEqual compares two descriptions,
' including their generator collections, through HeatingGeneratorFuelType.isEqual. The enums at
' the end carry no logic and start at zero.
Imports System.Xml.Serialization
Imports TPDx


''' <summary>
''' Types nested in a Module are found by name lookup without the HelperClasses qualifier, so other
''' code can write SolarLimitData rather than HelperClasses.SolarLimitData.
''' </summary>
Public Module HelperClasses
#Region "Custom Types 2017"
    ''' <summary>
    ''' Plain holder for three benchmark pairs; nothing here checks the values or relates them to
    ''' each other.
    ''' </summary>
    Public Class SolarLimitData
        Public Bnchmrk1Agg As Double
        Public Bnchmrk1FacadeWidth As Double
        Public Bnchmrk2Agg As Double
        Public Bnchmrk2Area As Double
        Public Bnchmrk3Agg As Double
        Public Bnchmrk3Area As Double

        ''' <summary>
        ''' Arguments map by position, so B1Facade lands in Bnchmrk1FacadeWidth and B2Area in
        ''' Bnchmrk2Area; swapping two Double arguments at a call site compiles but silently swaps
        ''' the benchmarks.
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
    ''' Per-activity settings filled once through the constructor; the initialisers on isMetalClad
    ''' and Name only matter if a field is read before the constructor body runs, since the
    ''' constructor overwrites both.
    ''' </summary>
    Public Class ActivityData
        Public isOfficeStorageSpace As Boolean
        Public isCorridororCirculation As Boolean
        Public refBuildingType As RefBuildType
        Public PeopleDensity As Single
        Public DisplayLighting As Single
        Public isNotinNCM As Boolean
        Public isHEPADef As Boolean
        Public TopLitSideLit As LitType
        Public bDimming As Boolean
        Public intSolarGainCheck As Integer
        Public isMetalClad As Boolean = False
        Public Name As String = ""


        ''' <summary>
        ''' Every parameter is stored as given, with no range or null checks; strName may be Nothing
        ''' and Name will then be Nothing rather than the empty string default.
        ''' </summary>
        Public Sub New(bOff As Boolean, bCorr As Boolean, refType As Integer, sPeo As Single, sDis As Single, bNCM As Boolean, bHEP As Boolean, iTop As Integer, bDim As Boolean, iSolarCheck As Integer, bMetal As Boolean, strName As String)

            'assign parameters to data class instances...
            Me.isOfficeStorageSpace = bOff
            Me.isCorridororCirculation = bCorr
            ' refType is an Integer assigned to a RefBuildType field, an implicit narrowing that
            ' compiles only with Option Strict Off; an integer with no matching enum member is
            ' stored as is.
            Me.refBuildingType = refType
            Me.PeopleDensity = sPeo
            Me.DisplayLighting = sDis
            Me.isNotinNCM = bNCM
            Me.isHEPADef = bHEP
            ' Same implicit Integer-to-enum assignment as refBuildingType: iTop is stored in the
            ' LitType field without checking it names a member.
            Me.TopLitSideLit = iTop
            Me.bDimming = bDim
            Me.intSolarGainCheck = iSolarCheck
            Me.isMetalClad = bMetal
            Me.Name = strName
        End Sub
    End Class

    ''' <summary>
    ''' Holds twelve hour counts in one fixed array and sums them on request.
    ''' </summary>
    Public Class Sys_Heat_T_Hours
        Public bb(11) As Integer ' this is actually set of 12 hours counts, zero claim base on 12 not 11 as might be expected.

        ''' <summary>
        ''' hoursN is stored at index N-1, so hours1 goes to bb(0) and hours12 to bb(11); all twelve
        ''' must be supplied.
        ''' </summary>
        Public Sub New(hours1 As Integer, hours2 As Integer, hours3 As Integer, hours4 As Integer, hours5 As Integer, hours6 As Integer, hours7 As Integer, hours8 As Integer, hours9 As Integer, hours10 As Integer, hours11 As Integer, hours12 As Integer)
            bb(0) = hours1
            bb(1) = hours2
            bb(2) = hours3
            bb(3) = hours4
            bb(4) = hours5
            bb(5) = hours6
            bb(6) = hours7
            bb(7) = hours8
            bb(8) = hours9
            bb(9) = hours10
            bb(10) = hours11
            bb(11) = hours12


        End Sub

        ''' <summary>
        ''' Adds all twelve entries from index 0 to 11 in Integer arithmetic; for example twelve
        ''' counts of 250 give 3000.
        ''' </summary>
        Public Function GetAnnualHours() As Integer
            Dim cuml As Integer = 0
            For i As Integer = 0 To 11
                cuml = cuml + bb(i)
            Next
            Return cuml
        End Function
    End Class

    ''' <summary>
    ''' Four efficacy values stored by position; the constructor is the only place the class sets
    ''' them.
    ''' </summary>
    Public Class EfficacyData
        '*Constructor*
        Public Sub New(SLNLEff As Double, TLEff As Double, ModularSLNLEff As Double, ModularTLEff As Double)
            Me.SLNLEfficacy = SLNLEff
            Me.TLEfficacy = TLEff
            Me.ModularSLNLEfficacy = ModularSLNLEff
            Me.ModularTLEfficacy = ModularTLEff


        End Sub

        Public SLNLEfficacy As Double
        Public TLEfficacy As Double
        Public ModularSLNLEfficacy As Double
        Public ModularTLEfficacy As Double

    End Class
#End Region


    ''' <summary>
    ''' Carries one message string and writes it through the TPDx XmlWrapper when serialised.
    ''' </summary>
    Public Class UKBRDataError
        Implements TPDx.IXmlSerialise


        ''' <summary>
        ''' Starts as the empty string, so serialising before the message is set writes an empty
        ''' value rather than Nothing.
        ''' </summary>
        Private strMessageField As String = "" 'String
        Public Property strMessage() As String
            Get
                Return Me.strMessageField
            End Get
            Set
                Me.strMessageField = Value
            End Set
        End Property
        ''' <summary>
        ''' Passes the backing field straight to node.Serialise under the name "strMessage"; any
        ''' other field added to the class is not written unless it is added here too.
        ''' </summary>
        Public Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
            node.Serialise("strMessage", Me.strMessageField)
        End Sub

    End Class

    ''' <summary>
    ''' Container for annual totals and efficiencies; it computes nothing, so every value stays 0
    ''' until a caller assigns it.
    ''' </summary>
    Public Class UKBRAnnualSummary
        Private AreaServedField As Double
        ''' <summary>
        ''' SBEMFans and SBEMPumps are auto-properties kept apart from AnnualFanConsumption and
        ''' AnnualPumpConsumption; setting one pair does not change the other.
        ''' </summary>
        Public Property SBEMFans() As Double
        Public Property SBEMPumps() As Double
        ''' <summary>
        ''' AreaServedField has no initialiser, but as a Double it still starts at 0 like the other
        ''' backing fields.
        ''' </summary>
        Public Property AreaServed() As Double
            Get
                Return Me.AreaServedField
            End Get
            Set
                Me.AreaServedField = Value
            End Set
        End Property
        Private AnnualAuxiliaryConsumptionField As Double = 0
        Public Property AnnualAuxiliaryConsumption() As Double
            Get
                Return Me.AnnualAuxiliaryConsumptionField
            End Get
            Set
                Me.AnnualAuxiliaryConsumptionField = Value
            End Set
        End Property
        Private AnnualFanConsumptionField As Double = 0
        Public Property AnnualFanConsumption() As Double
            Get
                Return Me.AnnualFanConsumptionField
            End Get
            Set
                Me.AnnualFanConsumptionField = Value
            End Set
        End Property
        Private AnnualPumpConsumptionField As Double = 0
        Public Property AnnualPumpConsumption() As Double
            Get
                Return Me.AnnualPumpConsumptionField
            End Get
            Set
                Me.AnnualPumpConsumptionField = Value
            End Set
        End Property
        Private AnnualCoolingConsumptionField As Double = 0
        Public Property AnnualCoolingConsumption() As Double
            Get
                Return Me.AnnualCoolingConsumptionField
            End Get
            Set
                Me.AnnualCoolingConsumptionField = Value
            End Set
        End Property
        Private AnnualHeatingConsumptionField As Double = 0
        Public Property AnnualHeatingConsumption() As Double
            Get
                Return Me.AnnualHeatingConsumptionField
            End Get
            Set
                Me.AnnualHeatingConsumptionField = Value
            End Set
        End Property
        Private AnnualCoolingDemandField As Double = 0
        Public Property AnnualCoolingDemand() As Double
            Get
                Return Me.AnnualCoolingDemandField
            End Get
            Set
                Me.AnnualCoolingDemandField = Value
            End Set
        End Property
        Private AnnualHeatingDemandField As Double = 0
        Public Property AnnualHeatingDemand() As Double
            Get
                Return Me.AnnualHeatingDemandField
            End Get
            Set
                Me.AnnualHeatingDemandField = Value
            End Set
        End Property
        Private CoolingGeneratorEfficiencyField As Double = 0
        Public Property CoolingGeneratorEfficiency() As Double
            Get
                Return Me.CoolingGeneratorEfficiencyField
            End Get
            Set
                Me.CoolingGeneratorEfficiencyField = Value
            End Set
        End Property
        Private HeatingGeneratorEfficiencyField As Double = 0
        Public Property HeatingGeneratorEfficiency() As Double
            Get
                Return Me.HeatingGeneratorEfficiencyField
            End Get
            Set
                Me.HeatingGeneratorEfficiencyField = Value
            End Set
        End Property
        Private SeasonalCoolingSystemEfficiencyField As Double = 0
        Public Property SeasonalCoolingSystemEfficiency() As Double
            Get
                Return Me.SeasonalCoolingSystemEfficiencyField
            End Get
            Set
                Me.SeasonalCoolingSystemEfficiencyField = Value
            End Set
        End Property
        Private SeasonalHeatingSystemEfficiencyField As Double = 0
        Public Property SeasonalHeatingSystemEfficiency() As Double
            Get
                Return Me.SeasonalHeatingSystemEfficiencyField
            End Get
            Set
                Me.SeasonalHeatingSystemEfficiencyField = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds running totals plus the extreme U-values and the names of the surfaces that carry
    ''' them; nothing here updates them, so callers keep the totals and maximum and minimum
    ''' consistent.
    ''' </summary>
    Public Class WeightedUValueObj
        Private typeField As Functions.WeightedUValueObjType
        Public Property Type() As Functions.WeightedUValueObjType
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = Value
            End Set
        End Property
        Private totalAreaField As Double = 0
        Public Property TotalArea() As Double
            Get
                Return Me.totalAreaField
            End Get
            Set
                Me.totalAreaField = Value
            End Set
        End Property
        Private totalWeightedUValueField As Double = 0
        Public Property TotalWeightedUValue() As Double
            Get
                Return Me.totalWeightedUValueField
            End Get
            Set
                Me.totalWeightedUValueField = Value
            End Set
        End Property
        Private weightedUValueField As Double = 0
        Public Property WeightedUValue() As Double
            Get
                Return Me.weightedUValueField
            End Get
            Set
                Me.weightedUValueField = Value
            End Set
        End Property
        ''' <summary>
        ''' MaxUValue and MinUValue both begin at 0, so a caller tracking a minimum must not compare
        ''' the first surface against this starting value.
        ''' </summary>
        Private maxUValueField As Double = 0
        Public Property MaxUValue() As Double
            Get
                Return Me.maxUValueField
            End Get
            Set
                Me.maxUValueField = Value
            End Set
        End Property
        Private maxSurfNameField As String = ""
        Public Property MaxSurfName() As String
            Get
                Return Me.maxSurfNameField
            End Get
            Set
                Me.maxSurfNameField = Value
            End Set
        End Property
        Private minUValueField As Double = 0
        Public Property MinUValue() As Double
            Get
                Return Me.minUValueField
            End Get
            Set
                Me.minUValueField = Value
            End Set
        End Property
        Private minSurfNameField As String = ""
        Public Property MinSurfName() As String
            Get
                Return Me.minSurfNameField
            End Get
            Set
                Me.minSurfNameField = Value
            End Set
        End Property

        ''' <summary>
        ''' The parameterless form leaves both surface names empty and Type at the enum's zero
        ''' member.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Both the max and min surface names start as _defName, so until a caller overwrites them
        ''' they report that name rather than an empty string.
        ''' </summary>
        Public Sub New(ByVal _defName As String, _type As Functions.WeightedUValueObjType)
            MaxSurfName = _defName
            MinSurfName = _defName
            Type = _type
        End Sub

    End Class
    ''' <summary>
    ''' Describes one heating generator's fuel, seasonal value, capacity and heat-pump flags, and
    ''' holds the lookups that derive a value and a fuel source from a country and plant flags.
    ''' </summary>
    Public Class HeatingGeneratorFuelType
        ''' <summary>
        ''' Read by isEqual but written only by callers; SCoPLookup returns its result and does not
        ''' store it here.
        ''' </summary>
        Public Property notFuelSource() As TPDx.FuelSource
        Public Property notGeneratorSCoP() As Double
        Private CapacityField As Double
        Public Property Capacity() As Double
            Get
                Return Me.CapacityField
            End Get
            Set
                Me.CapacityField = Value
            End Set
        End Property
        Public Property ElectricHeatPump() As Boolean
        Public Property NonElectricHeatPump() As Boolean

        ''' <summary>
        ''' Compares field by field and returns False at the first difference. Fuel sources are
        ''' compared by Type and CO2Factor, not by reference, and every Double test is exact, so
        ''' 0.19 and 0.1900001 differ. A Nothing argument throws NullReferenceException on the first
        ''' access.
        ''' </summary>
        Public Function isEqual(genFuelType As HeatingGeneratorFuelType) As Boolean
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
        ''' Starts from 63 and narrows by country, then bNoLitSideLit, then bSpaceHeating, then
        ''' heat-pump kind, then fuel type. Only the parameters are read, and bDirectElectric and
        ''' isMainsGasAvailable are not used. Any country without a Case, or a fuel type missing
        ''' from the inner lists, returns 63. When both heat-pump flags are True the non-electric
        ''' value wins, because it is tested first.
        ''' </summary>
        Public Function SCoPLookup(ByVal bNoLitSideLit As Boolean, bSpaceHeating As Boolean, bRadiant As Boolean, ByVal bElectricHeatPump As Boolean, bNonElectricHeatPump As Boolean, ByVal bDirectElectric As Boolean, sourceFuelSource As TPDx.FuelSource, regsCountry As CountryType, ByVal isMainsGasAvailable As Boolean) As Double
            Dim retSCoP As Double = 63D

            ' Each non-space-heating value is 19/18 of its space-heating counterpart, for example
            ' 81.9 becoming 86.45 and 243 becoming 256.5; bRadiant is read only on space-heating
            ' paths.
            Select Case regsCountry
                ' Wales ignores heat-pump flags and fuel type. With bNoLitSideLit False, space
                ' heating and radiant give 86; with bNoLitSideLit True radiant is ignored, so
                ' space heating always gives 81.9.
                Case CountryType.Wales
                    If bNoLitSideLit Then
                        If bSpaceHeating Then
                            retSCoP = 81.9
                        Else
                            retSCoP = 86.45
                        End If
                    Else
                        If bSpaceHeating Then
                            If bRadiant Then
                                retSCoP = 86
                            Else
                                retSCoP = 81.9
                            End If
                        Else
                            retSCoP = 86.45
                        End If
                    End If

                ' England tests the heat-pump flags before the fuel type, so an electric heat pump
                ' gives 243 for space heating whatever sourceFuelSource.Type holds.
                Case CountryType.England

                    If bNoLitSideLit Then
                        If bSpaceHeating Then
                            If bNonElectricHeatPump Then
                                retSCoP = 126
                            ElseIf bElectricHeatPump Then
                                retSCoP = 243
                            Else

                                ' Wood types keep 63; every other listed fuel gives 81.9 here.
                                ' Radiant makes no difference under bNoLitSideLit.
                                Select Case sourceFuelSource.Type
                                    Case TPDx.tpdxEnums.FuelType.Wood, TPDx.tpdxEnums.FuelType.WoodChips, TPDx.tpdxEnums.FuelType.WoodLogs
                                        retSCoP = 63
                                    Case TPDx.tpdxEnums.FuelType.MainsGas, TPDx.tpdxEnums.FuelType.LPG, TPDx.tpdxEnums.FuelType.Anthracite, TPDx.tpdxEnums.FuelType.Butane
                                        retSCoP = 81.9
                                    Case TPDx.tpdxEnums.FuelType.Biogas, TPDx.tpdxEnums.FuelType.BioOil, TPDx.tpdxEnums.FuelType.HeatingOil
                                        retSCoP = 81.9
                                    Case TPDx.tpdxEnums.FuelType.Electricity
                                        retSCoP = 81.9
                                    Case TPDx.tpdxEnums.FuelType.District
                                        retSCoP = 81.9
                                End Select
                            End If
                        Else
                            If bNonElectricHeatPump Then
                                retSCoP = 133
                            ElseIf bElectricHeatPump Then
                                retSCoP = 256.5
                            Else
                                Select Case sourceFuelSource.Type
                                    Case TPDx.tpdxEnums.FuelType.Wood, TPDx.tpdxEnums.FuelType.WoodChips, TPDx.tpdxEnums.FuelType.WoodLogs
                                        retSCoP = 66.5
                                    Case TPDx.tpdxEnums.FuelType.MainsGas, TPDx.tpdxEnums.FuelType.LPG, TPDx.tpdxEnums.FuelType.Anthracite, TPDx.tpdxEnums.FuelType.Butane
                                        retSCoP = 86.45
                                    Case TPDx.tpdxEnums.FuelType.Biogas, TPDx.tpdxEnums.FuelType.BioOil, TPDx.tpdxEnums.FuelType.HeatingOil
                                        retSCoP = 86.45
                                    Case TPDx.tpdxEnums.FuelType.Electricity
                                        retSCoP = 86.45
                                    Case TPDx.tpdxEnums.FuelType.District
                                        retSCoP = 86.45
                                End Select
                            End If
                        End If
                    Else
                        ' With bNoLitSideLit False, radiant space heating raises gas, oil, bio,
                        ' electricity and district from 81.9 to 86; wood stays at 63 either way.
                        If bSpaceHeating Then
                            If bNonElectricHeatPump Then
                                retSCoP = 126
                            ElseIf bElectricHeatPump Then
                                retSCoP = 243
                            Else
                                Select Case sourceFuelSource.Type
                                    Case TPDx.tpdxEnums.FuelType.Wood, TPDx.tpdxEnums.FuelType.WoodChips, TPDx.tpdxEnums.FuelType.WoodLogs
                                        retSCoP = 63
                                    Case TPDx.tpdxEnums.FuelType.MainsGas, TPDx.tpdxEnums.FuelType.LPG, TPDx.tpdxEnums.FuelType.Anthracite, TPDx.tpdxEnums.FuelType.Butane
                                        If bRadiant Then
                                            retSCoP = 86
                                        Else
                                            retSCoP = 81.9
                                        End If
                                    Case TPDx.tpdxEnums.FuelType.Biogas, TPDx.tpdxEnums.FuelType.BioOil, TPDx.tpdxEnums.FuelType.HeatingOil
                                        If bRadiant Then
                                            retSCoP = 86
                                        Else
                                            retSCoP = 81.9
                                        End If
                                    Case TPDx.tpdxEnums.FuelType.Electricity
                                        If bRadiant Then
                                            retSCoP = 86
                                        Else
                                            retSCoP = 81.9
                                        End If
                                    Case TPDx.tpdxEnums.FuelType.District
                                        If bRadiant Then
                                            retSCoP = 86
                                        Else
                                            retSCoP = 81.9
                                        End If
                                End Select
                            End If
                        Else
                            ' Outside space heating, radiant is not read, so these values match
                            ' the bNoLitSideLit branch above.
                            If bNonElectricHeatPump Then
                                retSCoP = 133
                            ElseIf bElectricHeatPump Then
                                retSCoP = 256.5
                            Else
                                Select Case sourceFuelSource.Type
                                    Case TPDx.tpdxEnums.FuelType.Wood, TPDx.tpdxEnums.FuelType.WoodChips, TPDx.tpdxEnums.FuelType.WoodLogs
                                        retSCoP = 66.5
                                    Case TPDx.tpdxEnums.FuelType.MainsGas, TPDx.tpdxEnums.FuelType.LPG, TPDx.tpdxEnums.FuelType.Anthracite, TPDx.tpdxEnums.FuelType.Butane
                                        retSCoP = 86.45
                                    Case TPDx.tpdxEnums.FuelType.Biogas, TPDx.tpdxEnums.FuelType.BioOil, TPDx.tpdxEnums.FuelType.HeatingOil
                                        retSCoP = 86.45
                                    Case TPDx.tpdxEnums.FuelType.Electricity
                                        retSCoP = 86.45
                                    Case TPDx.tpdxEnums.FuelType.District
                                        retSCoP = 86.45
                                End Select
                            End If
                        End If
                    End If
                ' Scotland follows England's shape with two differences: an electric heat pump
                ' gives 157.5 (166.25 outside space heating), and electricity as a fuel gives 90
                ' (95 outside space heating).
                Case CountryType.Scotland
                    If bNoLitSideLit Then
                        If (bSpaceHeating) Then

                            If bNonElectricHeatPump Then
                                retSCoP = 126
                            ElseIf bElectricHeatPump Then
                                retSCoP = 157.5
                            Else
                                Select Case sourceFuelSource.Type
                                    Case TPDx.tpdxEnums.FuelType.Wood, TPDx.tpdxEnums.FuelType.WoodChips, TPDx.tpdxEnums.FuelType.WoodLogs
                                        retSCoP = 63
                                    Case TPDx.tpdxEnums.FuelType.MainsGas, TPDx.tpdxEnums.FuelType.LPG, TPDx.tpdxEnums.FuelType.Anthracite, TPDx.tpdxEnums.FuelType.Butane
                                        retSCoP = 81.9
                                    Case TPDx.tpdxEnums.FuelType.Biogas, TPDx.tpdxEnums.FuelType.BioOil, TPDx.tpdxEnums.FuelType.HeatingOil
                                        retSCoP = 81.9
                                    Case TPDx.tpdxEnums.FuelType.Electricity
                                        retSCoP = 90
                                    Case TPDx.tpdxEnums.FuelType.District
                                        retSCoP = 81.9
                                End Select
                            End If
                        Else

                            If bNonElectricHeatPump Then
                                retSCoP = 133
                            ElseIf bElectricHeatPump Then
                                retSCoP = 166.25
                            Else
                                Select Case sourceFuelSource.Type
                                    Case TPDx.tpdxEnums.FuelType.Wood, TPDx.tpdxEnums.FuelType.WoodChips, TPDx.tpdxEnums.FuelType.WoodLogs
                                        retSCoP = 66.5
                                    Case TPDx.tpdxEnums.FuelType.MainsGas, TPDx.tpdxEnums.FuelType.LPG, TPDx.tpdxEnums.FuelType.Anthracite, TPDx.tpdxEnums.FuelType.Butane
                                        retSCoP = 86.45
                                    Case TPDx.tpdxEnums.FuelType.Biogas, TPDx.tpdxEnums.FuelType.BioOil, TPDx.tpdxEnums.FuelType.HeatingOil
                                        retSCoP = 86.45
                                    Case TPDx.tpdxEnums.FuelType.Electricity
                                        retSCoP = 95
                                    Case TPDx.tpdxEnums.FuelType.District
                                        retSCoP = 86.45
                                End Select

                            End If
                        End If

                    Else

                        If bSpaceHeating Then

                            If bNonElectricHeatPump Then
                                retSCoP = 126
                            ElseIf bElectricHeatPump Then
                                retSCoP = 157.5
                            Else
                                Select Case sourceFuelSource.Type
                                    Case TPDx.tpdxEnums.FuelType.Wood, TPDx.tpdxEnums.FuelType.WoodChips, TPDx.tpdxEnums.FuelType.WoodLogs
                                        retSCoP = 63
                                    Case TPDx.tpdxEnums.FuelType.MainsGas, TPDx.tpdxEnums.FuelType.LPG, TPDx.tpdxEnums.FuelType.Anthracite, TPDx.tpdxEnums.FuelType.Butane
                                        If bRadiant Then
                                            retSCoP = 86
                                        Else
                                            retSCoP = 81.9
                                        End If
                                    Case TPDx.tpdxEnums.FuelType.Biogas, TPDx.tpdxEnums.FuelType.BioOil, TPDx.tpdxEnums.FuelType.HeatingOil
                                        If bRadiant Then
                                            retSCoP = 86
                                        Else
                                            retSCoP = 81.9
                                        End If
                                    ' Radiant electric space heating gives 86 here, while the
                                    ' non-radiant case keeps Scotland's electricity value of 90.
                                    Case TPDx.tpdxEnums.FuelType.Electricity
                                        If bRadiant Then
                                            retSCoP = 86
                                        Else
                                            retSCoP = 90
                                        End If
                                    Case TPDx.tpdxEnums.FuelType.District
                                        If bRadiant Then
                                            retSCoP = 86
                                        Else
                                            retSCoP = 81.9
                                        End If
                                End Select


                            End If
                        Else
                            If bNonElectricHeatPump Then
                                retSCoP = 133
                            ElseIf bElectricHeatPump Then
                                retSCoP = 166.25
                            Else
                                Select Case sourceFuelSource.Type
                                    Case TPDx.tpdxEnums.FuelType.Wood, TPDx.tpdxEnums.FuelType.WoodChips, TPDx.tpdxEnums.FuelType.WoodLogs
                                        retSCoP = 66.5
                                    Case TPDx.tpdxEnums.FuelType.MainsGas, TPDx.tpdxEnums.FuelType.LPG, TPDx.tpdxEnums.FuelType.Anthracite, TPDx.tpdxEnums.FuelType.Butane
                                        retSCoP = 86.45
                                    Case TPDx.tpdxEnums.FuelType.Biogas, TPDx.tpdxEnums.FuelType.BioOil, TPDx.tpdxEnums.FuelType.HeatingOil
                                        retSCoP = 86.45
                                    Case TPDx.tpdxEnums.FuelType.Electricity
                                        retSCoP = 95
                                    Case TPDx.tpdxEnums.FuelType.District
                                        retSCoP = 86.45
                                End Select
                            End If

                        End If
                    End If


            End Select

            ' Still 63 when no Case or If branch assigned a value.
            Return retSCoP

        End Function

        ''' <summary>
        ''' Returns a new FuelSource rather than changing the argument. Only Type is set, plus
        ''' CO2Factor for district heating, so other members stay as a new FuelSource leaves them. A
        ''' country without a Case, or a fuel type missing from the lists, returns that fresh object
        ''' with Type at its default. bDirectElectric is not read.
        ''' </summary>
        Public Function FuelSourceLookup(ByVal fuelSource As TPDx.FuelSource, ByVal bElectricHeatPump As Boolean, ByVal bDirectElectric As Boolean, ByVal bNonElectricHeatPump As Boolean, regsCountry As CountryType, ByVal isMainsGasAvailable As Boolean) As TPDx.FuelSource
            Dim retFS As New TPDx.FuelSource
            Select Case regsCountry

                Case CountryType.England
                    ' A non-electric heat pump copies the fuel type straight across, district
                    ' included, so in that case the CO2 factor is neither copied nor clamped.
                    If bNonElectricHeatPump Then
                        retFS.Type = fuelSource.Type
                    Else
                        Select Case fuelSource.Type
                            Case TPDx.tpdxEnums.FuelType.Wood, TPDx.tpdxEnums.FuelType.WoodChips, TPDx.tpdxEnums.FuelType.WoodLogs, TPDx.tpdxEnums.FuelType.MainsGas, TPDx.tpdxEnums.FuelType.Anthracite, TPDx.tpdxEnums.FuelType.LPG, TPDx.tpdxEnums.FuelType.Butane
                                retFS.Type = fuelSource.Type
                            ' Biogas, bio-oil and heating oil all map to LPG.
                            Case TPDx.tpdxEnums.FuelType.Biogas, TPDx.tpdxEnums.FuelType.BioOil, TPDx.tpdxEnums.FuelType.HeatingOil
                                retFS.Type = TPDx.tpdxEnums.FuelType.LPG
                            Case TPDx.tpdxEnums.FuelType.Electricity
                                ' In England electricity stays electricity only with an electric
                                ' heat pump; direct electric and other electric cases map to LPG.
                                If bElectricHeatPump Then
                                    retFS.Type = TPDx.tpdxEnums.FuelType.Electricity
                                Else
                                    retFS.Type = TPDx.tpdxEnums.FuelType.LPG
                                End If
                            Case TPDx.tpdxEnums.FuelType.District

                                ' District heating keeps its type, and its CO2 factor is clamped
                                ' into the range 0.19 to 0.4.
                                SetDistrictHeatingFuelSourceCO2Factor(retFS, fuelSource, 0.19, 0.4)
                        End Select

                    End If
                Case CountryType.Scotland
                    If bNonElectricHeatPump Then
                        retFS.Type = fuelSource.Type
                    Else
                        Select Case fuelSource.Type
                            Case TPDx.tpdxEnums.FuelType.Wood, TPDx.tpdxEnums.FuelType.WoodChips, TPDx.tpdxEnums.FuelType.WoodLogs, TPDx.tpdxEnums.FuelType.MainsGas, TPDx.tpdxEnums.FuelType.Anthracite, TPDx.tpdxEnums.FuelType.LPG, TPDx.tpdxEnums.FuelType.Butane
                                retFS.Type = fuelSource.Type
                            Case TPDx.tpdxEnums.FuelType.Biogas, TPDx.tpdxEnums.FuelType.BioOil, TPDx.tpdxEnums.FuelType.HeatingOil
                                retFS.Type = TPDx.tpdxEnums.FuelType.LPG
                            ' Unlike England, Scotland keeps electricity whatever the heat-pump
                            ' flags say.
                            Case TPDx.tpdxEnums.FuelType.Electricity
                                retFS.Type = TPDx.tpdxEnums.FuelType.Electricity
                            Case TPDx.tpdxEnums.FuelType.District

                                SetDistrictHeatingFuelSourceCO2Factor(retFS, fuelSource, 0.19, 0.4)
                        End Select

                    End If
                ' Wales ignores the heat-pump flags entirely: district is clamped as elsewhere,
                ' and any other fuel becomes mains gas when isMainsGasAvailable is True and LPG
                ' otherwise.
                Case CountryType.Wales
                    Select Case fuelSource.Type
                        Case TPDx.tpdxEnums.FuelType.District

                            SetDistrictHeatingFuelSourceCO2Factor(retFS, fuelSource, 0.19, 0.4)
                        Case Else
                            If isMainsGasAvailable Then
                                retFS.Type = TPDx.tpdxEnums.FuelType.MainsGas
                            Else
                                retFS.Type = TPDx.tpdxEnums.FuelType.LPG
                            End If
                    End Select
            End Select

            Return retFS
        End Function

        ''' <summary>
        ''' Sets the type to District and clamps the actual CO2 factor into the closed range from
        ''' lowerCO2Bound to upperCO2Bound. With 0.19 and 0.4, an input of 0.1 gives 0.19, 0.25
        ''' gives 0.25, and 0.4 or 0.55 give 0.4, the value at the upper bound reaching it through
        ''' the Else. ByRef lets the changes reach the caller's retFS whether FuelSource is a class
        ''' or a structure.
        ''' </summary>
        Private Sub SetDistrictHeatingFuelSourceCO2Factor(ByRef notFuelSource As TPDx.FuelSource, actFuelSource As TPDx.FuelSource, lowerCO2Bound As Double, upperCO2Bound As Double)
            notFuelSource.Type = TPDx.tpdxEnums.FuelType.District
            If actFuelSource.CO2Factor <= lowerCO2Bound Then
                notFuelSource.CO2Factor = lowerCO2Bound
            ElseIf actFuelSource.CO2Factor > lowerCO2Bound And actFuelSource.CO2Factor < upperCO2Bound Then
                notFuelSource.CO2Factor = actFuelSource.CO2Factor
            Else
                notFuelSource.CO2Factor = upperCO2Bound
            End If
        End Sub

        ''' <summary>
        ''' Straight-line value at x through (x0, y0) and (x1, y1). For example x0=0, x1=10, y0=0,
        ''' y1=100, x=2.5 gives (2.5*100 + 7.5*0)/10 = 25. An x outside x0..x1 extrapolates, and x1
        ''' equal to x0 divides a Double by zero, giving infinity or NaN instead of an exception.
        ''' </summary>
        Public Shared Function LinearInterpolation(x0 As Double, x1 As Double, y0 As Double, y1 As Double, x As Double) As Double
            Return (((x - x0) * y1) + ((x1 - x) * y0)) / (x1 - x0)


        End Function
    End Class

    ''' <summary>
    ''' Groups the flags of one plant with the generator fuel types it uses, so two descriptions can
    ''' be tested for equivalence.
    ''' </summary>
    Public Class NotionalPlantDescription
        Public Property GUID As String
        Public Property NoLitSideLit As Boolean
        Public Property SpaceHeating As Boolean
        Public Property Radiant As Boolean
        Public Property DirectElectric As Boolean
        ''' <summary>
        ''' Starts as an empty collection, so isEqual can loop over it without a Nothing check
        ''' unless a caller assigns Nothing.
        ''' </summary>
        Public Property notGeneratorFuelTypeCol() As Collections.ObjectModel.Collection(Of HeatingGeneratorFuelType) = New Collections.ObjectModel.Collection(Of HeatingGeneratorFuelType)
        ''' <summary>
        ''' Flags are compared first. GUID is compared only when DirectElectric is False, so two
        ''' direct-electric descriptions with different GUIDs can still be equal, and String.Equals
        ''' treats two Nothing GUIDs as equal.
        ''' </summary>
        Public Function isEqual(notPlantDesc As NotionalPlantDescription) As Boolean
            If SpaceHeating <> notPlantDesc.SpaceHeating Then
                Return False
            ElseIf DirectElectric <> notPlantDesc.DirectElectric Then
                Return False
            ElseIf DirectElectric = False And String.Equals(GUID, notPlantDesc.GUID) = False Then
                Return False
            ElseIf NoLitSideLit <> notPlantDesc.NoLitSideLit Then
                Return False
            ElseIf Radiant <> notPlantDesc.Radiant Then
                Return False
            Else
                ' Each generator here must match some generator in the other collection through
                ' HeatingGeneratorFuelType.isEqual. The test runs one way only and does not
                ' compare counts: an empty collection here matches any other, and several entries
                ' here may match the same entry there.
                For Each fueltype In notGeneratorFuelTypeCol
                    For Each otherFuelType In notPlantDesc.notGeneratorFuelTypeCol
                        If fueltype.isEqual(otherFuelType) Then
                            ' Jumps to the label just before the outer Next, which skips Return
                            ' False and moves on to the next generator.
                            GoTo FoundFuelTypeMatch 'Then go on check next Fuel type for match in Plant Desc Col.
                        End If
                    Next
                    ' Reached only when the inner loop found no match for the current generator,
                    ' so one unmatched generator makes the descriptions unequal.
                    Return False
FoundFuelTypeMatch:
                Next
                Return True

            End If
        End Function
    End Class

#Region "Bristish Regs HelperClasses"
    ''' <summary>
    ''' Pairs an activity identifier with an area; the identifier property is Private, so only this
    ''' class can reach it.
    ''' </summary>
    Public Class ActivityArea
        Private activityIDField As Integer 'List of Activities
        Private Property activityID() As Integer
            Get
                Return Me.activityIDField
            End Get
            Set
                Me.activityIDField = Value
            End Set
        End Property
        Private areaField As Double 'm^2
        ''' <summary>
        ''' Reads and writes areaField, the area value, under the name BRUKLData.
        ''' </summary>
        Public Property BRUKLData() As Double
            Get
                Return Me.areaField
            End Get
            Set
                Me.areaField = Value
            End Set
        End Property
    End Class
#End Region
End Module

''' <summary>
''' Default numbering gives None 0 and the other four members 1 to 4, so an unassigned APDType
''' variable reads as None.
''' </summary>
Public Enum APDType
    None
    AutoOn_Dimmed
    AutoOn_AutoOff
    ManualOn_Dimmed
    ManualOn_AutoOff
End Enum

#Region "Regulations Enums"

'Main Enums
Public Enum BuildingRegulationType
    ''' <summary>
    ''' Members number from 0 in this order, so inserting a member before another shifts every
    ''' integer value stored or passed for the later ones.
    ''' </summary>
    EnglandBuildingRegulationsPartL
    ScottishBuildingRegulations
    NorthernIrelandBuildingRegulations
    RepublicOfIrelandBuildingRegulations
    WalesBuildingRegulationsPartL2014
End Enum


''' <summary>
''' Other is 0 and therefore the value of any BuildingCategoryType that was never set.
''' </summary>
Public Enum BuildingCategoryType
    Other
    ShellFitOut
    Extensions
End Enum

''' <summary>
''' Design is 0, so a BuildFileType left unset reads as Design.
''' </summary>
Public Enum BuildFileType
    Design
    Notional
    Reference
End Enum

''' <summary>
''' Unassigned is 0, so an element type that was never set reads as Unassigned; ExternalWalls
''' through HighUsageEntranceDoors follow as 1 to 14.
''' </summary>
Public Enum BuildingElementType
    Unassigned
    ExternalWalls
    CurtainWalling
    Windows
    ExposedAndGroundFloors
    Roof
    Rooflights
    RoofWindows
    InternalWalls
    InternalWindows
    InternalFloors
    PedestrianDoors
    DisplayWindows
    VehicleAccessDoors
    HighUsageEntranceDoors
End Enum

#End Region
