' Small data-holder classes for the building-regulations data code, covering solar benchmark
' limits, per-activity settings, hour counts, daylight efficacies, an XML-serialisable error
' message, annual performance figures, U-value weighting and activity areas. Most of them only
' store what their constructor or setters receive. Real logic sits in three places: the short
' SolarLimitData constructor derives normalised figures, Sys_Heat_T_Hours totals its twelve slots,
' and WeightedUValueObj keeps running totals that change with each AddBEData call. The classes
' share no state and need no particular call order, apart from WeightedUValueObj, whose results
' depend on every element added so far.
Imports TPDx2021

Public Module HelperClasses


#Region "nCIBSE PVD"
 
    ''' <summary>
    ''' Three benchmark aggregates, in GWh per the field comments, each paired with a normalised
    ''' figure: benchmark 1 per metre of glazed facade width, benchmarks 2 and 3 per square metre of
    ''' net lettable area.
    ''' </summary>
    Public Class SolarLimitData
        Public Bnchmrk1Agg As Double    ' GWh
        Public Bnchmrk1SolarPerFacadeWidth As Double    ' kWh/m(glz facade width)
        Public Bnchmrk2Agg As Double    ' GWh
        Public Bnchmrk2SolarPerArea As Double   ' kWh/m2(nla)
        Public Bnchmrk3Agg As Double    ' GWh
        Public Bnchmrk3SolarPerArea As Double   ' kWh/m2(nla)

        ''' <summary>
        ''' Stores all six values exactly as given, so here the normalised figures are not checked
        ''' against the aggregates.
        ''' </summary>
        Public Sub New(ByVal B1Agg As Double, ByVal B1SolarPerFacade As Double, ByVal B2Agg As Double, ByVal B2SolarPerArea As Double, ByVal B3Agg As Double, ByVal B3SolarPerArea As Double)
            Bnchmrk1Agg = B1Agg
            Bnchmrk1SolarPerFacadeWidth = B1SolarPerFacade
            Bnchmrk2Agg = B2Agg
            Bnchmrk2SolarPerArea = B2SolarPerArea
            Bnchmrk3Agg = B3Agg
            Bnchmrk3SolarPerArea = B3SolarPerArea
        End Sub

        ''' <summary>
        ''' Derives each normalised figure by dividing its aggregate by a fixed divisor, 9000 for
        ''' benchmark 1 and 400000 for benchmarks 2 and 3; e.g. B1Agg 18 gives 18 / 9000 = 0.002,
        ''' and B2Agg 40 gives 40 / 400000 = 0.0001. A zero aggregate simply gives zero.
        ''' </summary>
        Public Sub New(ByVal B1Agg As Double, ByVal B2Agg As Double, ByVal B3Agg As Double)
            Bnchmrk1Agg = B1Agg
            Bnchmrk1SolarPerFacadeWidth = B1Agg / 9000
            Bnchmrk2Agg = B2Agg
            Bnchmrk2SolarPerArea = B2Agg / 400000
            Bnchmrk3Agg = B3Agg
            Bnchmrk3SolarPerArea = B3Agg / 400000
        End Sub

    End Class

#End Region 'nCIBSE PVD


#Region "Lighting Database"

    ''' <summary>
    ''' Per-activity record of occupancy, lighting, classification and hot-water settings, filled in
    ''' a single step by the constructor.
    ''' </summary>
    Public Class ActivityData

        Public isOfficeStorageSpace As Boolean
        Public isCorridororCirculation As Boolean
        Public refBuildingType As RefBuildType
        Public PeopleDensity As Double
        Public DisplayLighting As Double
        Public isNotinNCM As Boolean
        Public isHEPADef As Boolean
        Public TopLitSideLit As LitType
        Public bDimming As Boolean                  ' Whether spaces of this activity are designed with dimming controls
        Public intSolarGainCheck As Integer         ' Whether the activity should use facade percentage (-1) or glazing-to-area ratio (1) when choosing SLG checks
        Public isMetalClad As Boolean = False
        Public Name As String = ""
        Public HWShowerFraction As Double   ' default showerhead ventilation : floor area ratio (0 for automatic)
        Public LightingLuxMin As Double
        Public LightingLuxMax As Double
        ''' <summary>
        ''' Held upper-cased, because the constructor applies ToUpper, so any comparison against it
        ''' must upper-case or ignore case on the other side.
        ''' </summary>
        Public DataChecksum As String

        ''' <summary>
        ''' refType and iTop are cast directly to RefBuildType and LitType with CType, so an integer
        ''' with no matching enum member is kept as that raw value rather than rejected. checksum
        ''' must not be Nothing, since ToUpper is called on it.
        ''' </summary>
        Public Sub New(ByVal bOff As Boolean, ByVal bCorr As Boolean, ByVal refType As Integer, ByVal sPeo As Double, ByVal sDis As Double,
                       ByVal bNCM As Boolean, ByVal bHEP As Boolean, ByVal iTop As Integer, ByVal bDim As Boolean, ByVal iSolarCheck As Integer,
                       ByVal bMetal As Boolean, ByVal strName As String, ByVal HWSF As Double, ByVal LLMin As Double, ByVal LLMax As Double, ByVal checksum As String)
            isOfficeStorageSpace = bOff
            isCorridororCirculation = bCorr
            refBuildingType = CType(refType, RefBuildType)
            PeopleDensity = sPeo
            DisplayLighting = sDis
            isNotinNCM = bNCM
            isHEPADef = bHEP
            TopLitSideLit = CType(iTop, LitType)
            bDimming = bDim
            intSolarGainCheck = iSolarCheck
            isMetalClad = bMetal
            Name = strName
            HWShowerFraction = HWSF
            LightingLuxMin = LLMin
            LightingLuxMax = LLMax
            DataChecksum = checksum.ToUpper
        End Sub

    End Class

#End Region 'Lighting Database

#Region "DemandControlledVentilationContinuousOp"

    ''' <summary>
    ''' Twelve integer hour counts, bl(0) to bl(11), whose sum gives the annual total for this
    ''' index.
    ''' </summary>
    Public Class Sys_Heat_T_Hours
        ''' <summary>
        ''' Fixed at 12 elements; GetAnnualHours reads exactly indices 0 to 11, so the array must
        ''' not be resized.
        ''' </summary>
        Public bl(0 To 11) As Integer

        ''' <summary>
        ''' Adds the twelve slots in index order; e.g. twelve slots of 100 hours each give 1200.
        ''' </summary>
        Public Function GetAnnualHours() As Integer
            ' Function to return the annual total of hours that are assigned to this index
            Dim i As Integer
            Dim iTot As Integer

            i = 0
            iTot = 0
            While i <= 11
                iTot += bl(i)
                i += 1
            End While
            GetAnnualHours = iTot
        End Function

        ''' <summary>
        ''' Parameters map in order, hours1 to bl(0) through hours12 to bl(11); values are taken as
        ''' given, with no range check.
        ''' </summary>
        Public Sub New(ByVal hours1 As Integer, ByVal hours2 As Integer, ByVal hours3 As Integer, ByVal hours4 As Integer, ByVal hours5 As Integer, ByVal hours6 As Integer, ByVal hours7 As Integer, ByVal hours8 As Integer, ByVal hours9 As Integer, ByVal hours10 As Integer, ByVal hours11 As Integer, ByVal hours12 As Integer)
            bl(0) = hours1
            bl(1) = hours2
            bl(2) = hours3
            bl(3) = hours4
            bl(4) = hours5
            bl(5) = hours6
            bl(6) = hours7
            bl(7) = hours8
            bl(8) = hours9
            bl(9) = hours10
            bl(10) = hours11
            bl(11) = hours12
        End Sub

    End Class

#End Region 'DemandControlledVentilationContinuousOp

#Region "Daylight Controls Efficacy"
    ''' <summary>
    ''' Four efficacy values, SLNL and TL, each with a Modular counterpart, stored as given without
    ''' derivation.
    ''' </summary>
    Public Class EfficacyData
        Public SLNLEfficacy As Double
        Public TLEfficacy As Double
        Public ModularSLNLEfficacy As Double
        Public ModularTLEfficacy As Double

        Public Sub New(ByVal SLNLEff As Double, ByVal TLEff As Double, ByVal ModularSLNLEff As Double, ByVal ModularTLEff As Double)
            SLNLEfficacy = SLNLEff
            TLEfficacy = TLEff
            ModularSLNLEfficacy = ModularSLNLEff
            ModularTLEfficacy = ModularTLEff
        End Sub
    End Class
#End Region

#Region "Error classes"

    ' non-tpdxError class. Some other way of recording errors following this sort of structure could probably be used instead
    Public Class UKBRDataError
        Implements IXmlSerialise

        ''' <summary>
        ''' Starts as an empty string, so a newly created error serialises an empty message rather
        ''' than Nothing.
        ''' </summary>
        Private strMessageField As String = ""
        Public Property strMessage() As String
            Get
                Return Me.strMessageField
            End Get
            Set(ByVal value As String)
                Me.strMessageField = value
            End Set
        End Property

#Region "IXmlSerialise Members"

        ''' <summary>
        ''' Writes only the message, under the element name strMessage, through the TPDx2021 XML
        ''' wrapper.
        ''' </summary>
        Public Sub Serialise(ByVal node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
            node.Serialise("strMessage", Me.strMessageField)
        End Sub

#End Region
    End Class

#End Region

#Region "Performance Results Reporting"

    ''' <summary>
    ''' Property bag of annual consumption, demand and efficiency values for one served area.
    ''' Nothing here computes or cross-checks them, so keeping consumption, demand and efficiency
    ''' consistent is left to whoever sets them.
    ''' </summary>
    Public Class UKBRAnnualSummary
        Private AreaServedField As Double
        Private AnnualAuxiliaryConsumptionField As Double = 0
        Private AnnualFanConsumptionField As Double = 0
        Private AnnualPumpConsumptionField As Double = 0
        Private AnnualCoolingConsumptionField As Double = 0
        Private AnnualHeatingConsumptionField As Double = 0
        Private AnnualCoolingDemandField As Double = 0
        Private AnnualHeatingDemandField As Double = 0
        Private CoolingGeneratorEfficiencyField As Double = 0
        Private HeatingGeneratorEfficiencyField As Double = 0
        Private SeasonalCoolingSystemEfficiencyField As Double = 0
        Private SeasonalHeatingSystemEfficiencyField As Double = 0
        ''' <summary>
        ''' These two are set and read independently of AnnualFanConsumption and
        ''' AnnualPumpConsumption; no code here links them.
        ''' </summary>
        Private SBEMFansField As Double = 0     ' fields for SBEM API
        Private SBEMPumpsField As Double = 0

        Public Property SBEMFans() As Double
            Get
                Return Me.SBEMFansField
            End Get
            Set(ByVal Value As Double)
                Me.SBEMFansField = Value
            End Set
        End Property

        Public Property SBEMPumps() As Double
            Get
                Return Me.SBEMPumpsField
            End Get
            Set(ByVal Value As Double)
                Me.SBEMPumpsField = Value
            End Set
        End Property

        Public Property AreaServed() As Double
            Get
                Return Me.AreaServedField
            End Get
            Set(ByVal Value As Double)
                Me.AreaServedField = Value
            End Set
        End Property

        Public Property AnnualAuxiliaryConsumption() As Double
            Get
                Return Me.AnnualAuxiliaryConsumptionField
            End Get
            Set(ByVal Value As Double)
                Me.AnnualAuxiliaryConsumptionField = Value
            End Set
        End Property

        Public Property AnnualFanConsumption() As Double
            Get
                Return Me.AnnualFanConsumptionField
            End Get
            Set(ByVal Value As Double)
                Me.AnnualFanConsumptionField = Value
            End Set
        End Property

        Public Property AnnualPumpConsumption() As Double
            Get
                Return Me.AnnualPumpConsumptionField
            End Get
            Set(ByVal Value As Double)
                Me.AnnualPumpConsumptionField = Value
            End Set
        End Property


        Public Property AnnualCoolingConsumption() As Double
            Get
                Return Me.AnnualCoolingConsumptionField
            End Get
            Set(ByVal Value As Double)
                Me.AnnualCoolingConsumptionField = Value
            End Set
        End Property

        Public Property AnnualHeatingConsumption() As Double
            Get
                Return Me.AnnualHeatingConsumptionField
            End Get
            Set(ByVal Value As Double)
                Me.AnnualHeatingConsumptionField = Value
            End Set
        End Property

        Public Property AnnualCoolingDemand() As Double
            Get
                Return Me.AnnualCoolingDemandField
            End Get
            Set(ByVal Value As Double)
                Me.AnnualCoolingDemandField = Value
            End Set
        End Property

        Public Property AnnualHeatingDemand() As Double
            Get
                Return Me.AnnualHeatingDemandField
            End Get
            Set(ByVal Value As Double)
                Me.AnnualHeatingDemandField = Value
            End Set
        End Property


        Public Property CoolingGeneratorEfficiency() As Double
            Get
                Return Me.CoolingGeneratorEfficiencyField
            End Get
            Set(ByVal Value As Double)
                Me.CoolingGeneratorEfficiencyField = Value
            End Set
        End Property

        Public Property HeatingGeneratorEfficiency() As Double
            Get
                Return Me.HeatingGeneratorEfficiencyField
            End Get
            Set(ByVal Value As Double)
                Me.HeatingGeneratorEfficiencyField = Value
            End Set
        End Property

        Public Property SeasonalCoolingSystemEfficiency() As Double
            Get
                Return Me.SeasonalCoolingSystemEfficiencyField
            End Get
            Set(ByVal Value As Double)
                Me.SeasonalCoolingSystemEfficiencyField = Value
            End Set
        End Property


        Public Property SeasonalHeatingSystemEfficiency() As Double
            Get
                Return Me.SeasonalHeatingSystemEfficiencyField
            End Get
            Set(ByVal Value As Double)
                Me.SeasonalHeatingSystemEfficiencyField = Value
            End Set
        End Property
    End Class

#End Region 'Performance Results Reporting

#Region "Check UValue and Calculate WeightedUValue classes"


    ''' <summary>
    ''' Accumulates building elements one at a time into an area-weighted mean U-value, and tracks
    ''' the elements with the highest and lowest U-value together with their names.
    ''' </summary>
    Public Class WeightedUValueObj
        Private typeField As Functions.WeightedUValueObjType
        Private totalAreaField As Double = 0
        Private totalWeightedUValueField As Double = 0
        Private weightedUValueField As Double = 0

        ''' <summary>
        ''' Both extremes start at 0; AddBEData reads a MinUValue of 0 as nothing recorded yet.
        ''' </summary>
        Private maxUValueField As Double = 0
        Private maxSurfNameField As String = ""
        Private minUValueField As Double = 0
        Private minSurfNameField As String = ""

        ''' <summary>
        ''' Leaves both surface names empty and Type at the enum's default value.
        ''' </summary>
        Public Sub New()

        End Sub

        ' constructor for partial weighted uvalue obj
        Public Sub New(ByVal _defName As String, ByVal _type As Functions.WeightedUValueObjType)
            ' The default name is kept as the max or min surface name until an element replaces
            ' it; for the maximum this happens only once some U-value exceeds 0.
            Me.MaxSurfName = _defName
            Me.MinSurfName = _defName
            Me.Type = _type
        End Sub

        Public Property [Type]() As Functions.WeightedUValueObjType
            Get
                Return Me.typeField
            End Get
            Set(ByVal Value As Functions.WeightedUValueObjType)
                Me.typeField = Value
            End Set
        End Property

        Public Property TotalArea() As Double
            Get
                Return Me.totalAreaField
            End Get
            Set(ByVal Value As Double)
                Me.totalAreaField = Value
            End Set
        End Property

        Public Property TotalWeightedUValue() As Double
            Get
                Return Me.totalWeightedUValueField
            End Get
            Set(ByVal Value As Double)
                Me.totalWeightedUValueField = Value
            End Set
        End Property

        Public Property WeightedUValue() As Double
            Get
                Return weightedUValueField
            End Get
            Set(ByVal Value As Double)
                Me.weightedUValueField = Value
            End Set
        End Property

        Public Property MaxUValue() As Double
            Get
                Return Me.maxUValueField
            End Get
            Set(ByVal Value As Double)
                Me.maxUValueField = Value
            End Set
        End Property

        Public Property MaxSurfName() As String
            Get
                Return Me.maxSurfNameField
            End Get
            Set(ByVal Value As String)
                Me.maxSurfNameField = Value
            End Set
        End Property

        Public Property MinUValue() As Double
            Get
                Return Me.minUValueField
            End Get
            Set(ByVal Value As Double)
                Me.minUValueField = Value
            End Set
        End Property

        Public Property MinSurfName() As String
            Get
                Return Me.minSurfNameField
            End Get
            Set(ByVal Value As String)
                Me.minSurfNameField = Value
            End Set
        End Property
        ''' <summary>
        ''' Call once per element, because each call adds the element's area again and there is no
        ''' duplicate check. Strict comparisons mean that on a tie the earlier element's name is
        ''' kept.
        ''' </summary>
        Public Sub AddBEData(ByVal theBE As BuildingElement)
            ' test for max/min uValues in each BE
            If (Me.MaxUValue < theBE.UValue) Then
                Me.MaxUValue = theBE.UValue
                Me.MaxSurfName = theBE.Name
            End If
            ' The = 0 test lets the first element always set the minimum. An element with a
            ' U-value of 0 leaves the minimum at 0, so the next element overwrites it. Trace:
            ' U-values 0.3 then 0.2 set the minimum to 0.3, then 0.2.
            If (Me.MinUValue > theBE.UValue OrElse Me.MinUValue = 0) Then
                Me.MinUValue = theBE.UValue
                Me.MinSurfName = theBE.Name
            End If

            ' add up total area and total weighted uvalue
            Me.TotalArea += theBE.Area
            Me.TotalWeightedUValue += (theBE.UValue * theBE.Area)
            ' Recomputed from the running totals on every call; e.g. 10 m2 at 0.3 then 30 m2 at
            ' 0.2 give (3 + 6) / 40 = 0.225. With a total area of 0 the Double division yields NaN
            ' or infinity rather than an exception.
            Me.WeightedUValue = Me.TotalWeightedUValue / Me.TotalArea
        End Sub
    End Class

#End Region 'Check UValue and Calculate WeightedUValue classes

#Region "New to NCM"

    ''' <summary>
    ''' Pairs an activity ID with an area value. The ID property is Private, so from outside only
    ''' the area can be read or set, through BRUKLData.
    ''' </summary>
    Public Class ActivityArea

        Private activityIDField As Integer
        Private areaField As Double

        Private Property activityID() As Integer
            Get
                Return Me.activityIDField
            End Get
            Set(ByVal Value As Integer)
                Me.activityIDField = Value
            End Set
        End Property

        Public Property BRUKLData() As Double
            Get
                Return Me.areaField
            End Get
            Set(ByVal Value As Double)
                Me.areaField = Value
            End Set
        End Property
    End Class


#End Region

End Module
