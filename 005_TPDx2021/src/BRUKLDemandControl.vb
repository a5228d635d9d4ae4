''' <summary>
''' Models demand-controlled ventilation for fan energy: one class wraps the air flow regulation
''' enum, one wraps the demand control enum and derives its coefficient, and BRUKLDemandControl
''' holds one of each. CalculateDemandControlFreshAirRate uses the demand control coefficient to
''' pull the maximum fresh air rate down towards a reduced rate. ProportionOfMaxFanPower turns a
''' demand-controlled rate, divided by the maximum, into a fraction of full fan power read from a
''' piecewise-linear curve picked by the regulation type. Both methods read the wrapped objects, so
''' AirFlowRegulation and DCType must be set; both BRUKLDemandControl constructors set them.
''' </summary>
Public Class BRUKLAirFlowRegulationType
    Implements IXmlSerialise
#Region "Fields"
#End Region
#Region "Properties"
    Public Property Type As AirFlowRegulationType

#End Region
#Region "Methods"
    Public Overrides Function ToString() As String
        Return AirFlowRegulationTypeToString(Type)
    End Function
    ''' <summary>
    ''' Any value other than the two listed returns an empty string, because the result starts as ""
    ''' before the Select.
    ''' </summary>
    Private Function AirFlowRegulationTypeToString(ByVal type As AirFlowRegulationType) As String
        AirFlowRegulationTypeToString = ""

        Select Case type
            Case AirFlowRegulationType.DamperControl : AirFlowRegulationTypeToString = "Damper Control"
            Case AirFlowRegulationType.SpeedControl : AirFlowRegulationTypeToString = "Speed Control"
        End Select
    End Function

    'Default Constructor
    Sub New()

    End Sub

    Sub New(ByVal value As AirFlowRegulationType)
        Type = value
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        With node
            .SerialiseEnum("value", Type)
        End With
    End Sub
#End Region

End Class
''' <summary>
''' The parameterless constructor picks damper control and no demand control, so the fresh air rate
''' method returns the maximum unchanged until DCType is replaced.
''' </summary>
Public Class BRUKLDemandControl
    Implements IXmlSerialise
#Region "Properties"
    Public Property AirFlowRegulation As BRUKLAirFlowRegulationType
    Public Property DCType As BRUKLDemandControlType
#End Region
#Region "Methods"
    ''' <summary>
    ''' Returns the fraction of maximum fan power for running at FAR_DC instead of FAR_Max. Example:
    ''' FAR_Max 10 and FAR_DC 6.6 give a ratio of 0.66, which is 0.86 on the damper curve and 0.44
    ''' on the speed curve.
    ''' </summary>
    Public Function ProportionOfMaxFanPower(ByVal FAR_Max As Double, ByVal FAR_DC As Double) As Double
        If FAR_Max < 0 Then Throw New ArgumentException("The maximum fresh air cannot be negative.")
        If FAR_DC < 0 Then Throw New ArgumentException("The demand control fresh air rate cannot be negative.")

        ' Makes the divisor the larger value, so the ratio stays at or below 1: FAR_DC 12 with
        ' FAR_Max 10 becomes 10 / 12, about 0.833, not 1.2.
        FlipValsIfLowerBiggerThanUpper(FAR_DC, FAR_Max)

        Dim ratio As Double = FAR_DC / FAR_Max
        ' Zero for both rates gives 0 / 0, which is NaN; NaN fails both comparisons, passes this
        ' check and reaches Case Else in the curve method, which throws ArgumentException. FAR_Max
        ' 0 with a positive FAR_DC is swapped first and gives a ratio of 0.
        If ratio < 0 Or ratio > 1 Then Throw New Exception("As the fresh air rates are both positive, and FAR_Max is bigger than FAR_dc, it should be impossible to have a ratio outside of the range 0 to 1")

        Select Case AirFlowRegulation.Type
            Case AirFlowRegulationType.DamperControl : ProportionOfMaxFanPower = ProportionOfMaxFanPowerDamperControl(ratio)
            Case Else : ProportionOfMaxFanPower = ProportionOfMaxFanPowerSpeedControl(ratio)
        End Select
    End Function

    ''' <summary>
    ''' Coefficient 0 returns FAR_Max and 1 would return the reduced rate. Example: FAR_Max 10,
    ''' FAR_Min 4 and occupancy sensor control (0.85) give 0.85 * 6 + 0.15 * 10 = 6.6.
    ''' </summary>
    Public Function CalculateDemandControlFreshAirRate(ByVal FAR_Max As Double, ByVal FAR_Min As Double) As Double
        If FAR_Max < 0 Then Throw New ArgumentException("The maximum fresh air cannot be negative.")
        If FAR_Min < 0 Then Throw New ArgumentException("The minimum fresh air cannot be negative.")

        FlipValsIfLowerBiggerThanUpper(FAR_Min, FAR_Max)

        ' The reduced rate is 60% of the maximum unless the minimum is higher: FAR_Min 4 with
        ' FAR_Max 10 gives 6, and FAR_Min 7 gives 7.
        Dim avg As Double = Math.Max(FAR_Min, 0.6 * FAR_Max)
        Dim coeff As Double = DCType.Coefficient
        CalculateDemandControlFreshAirRate = (coeff * avg) + (1 - coeff) * FAR_Max
    End Function

    ''' <summary>
    ''' Damper curve through (0,0), (0.2,0.525), (0.4,0.65), (0.6,0.8) and (0.8,1.0), then flat at
    ''' 1.0. Select Case takes the first match, so exact points are tested before ranges and a
    ''' shared end such as 0.4 hits its exact case. Example: 0.3 gives 0.525 + 0.625 * 0.1 = 0.5875.
    ''' </summary>
    Private Function ProportionOfMaxFanPowerDamperControl(ByVal freshAirRatio As Double) As Double
        Select Case freshAirRatio
            Case 0              : ProportionOfMaxFanPowerDamperControl = 0.0
            Case 0.2            : ProportionOfMaxFanPowerDamperControl = 0.525
            Case 0.4            : ProportionOfMaxFanPowerDamperControl = 0.65
            Case 0.6            : ProportionOfMaxFanPowerDamperControl = 0.8
            Case 0.8            : ProportionOfMaxFanPowerDamperControl = 1.0
            Case 1.0            : ProportionOfMaxFanPowerDamperControl = 1.0
            Case 0 To 0.2       : ProportionOfMaxFanPowerDamperControl = LinearInterpolation(freshAirRatio, 0.0, 0.0, 0.2, 0.525)
            Case 0.2 To 0.4     : ProportionOfMaxFanPowerDamperControl = LinearInterpolation(freshAirRatio, 0.2, 0.525, 0.4, 0.65)
            Case 0.4 To 0.6     : ProportionOfMaxFanPowerDamperControl = LinearInterpolation(freshAirRatio, 0.4, 0.65, 0.6, 0.8)
            Case 0.6 To 0.8     : ProportionOfMaxFanPowerDamperControl = LinearInterpolation(freshAirRatio, 0.6, 0.8, 0.8, 1.0)
            Case 0.8 To 1.0     : ProportionOfMaxFanPowerDamperControl = 1.0
            Case Else           : Throw New ArgumentException("As the fresh air rates are both positive, and FAR_Max is bigger than FAR_dc, the ratio must be between 0 and 1 inclusive.")
        End Select
    End Function

    ''' <summary>
    ''' Speed curve through (0,0), (0.2,0.1), (0.4,0.18), (0.6,0.35), (0.8,0.65) and (1,1),
    ''' interpolated in every segment. It sits well below the damper curve at part flow: 0.5 gives
    ''' 0.18 + 0.85 * 0.1 = 0.265, against 0.725 for damper control.
    ''' </summary>
    Private Function ProportionOfMaxFanPowerSpeedControl(ByVal freshAirRatio As Double) As Double
        Select Case freshAirRatio
            Case 0              : ProportionOfMaxFanPowerSpeedControl = 0.0
            Case 0.2            : ProportionOfMaxFanPowerSpeedControl = 0.1
            Case 0.4            : ProportionOfMaxFanPowerSpeedControl = 0.18
            Case 0.6            : ProportionOfMaxFanPowerSpeedControl = 0.35
            Case 0.8            : ProportionOfMaxFanPowerSpeedControl = 0.65
            Case 1.0            : ProportionOfMaxFanPowerSpeedControl = 1.0
            Case 0 To 0.2       : ProportionOfMaxFanPowerSpeedControl = LinearInterpolation(freshAirRatio, 0.0, 0.0, 0.2, 0.1)
            Case 0.2 To 0.4     : ProportionOfMaxFanPowerSpeedControl = LinearInterpolation(freshAirRatio, 0.2, 0.1, 0.4, 0.18)
            Case 0.4 To 0.6     : ProportionOfMaxFanPowerSpeedControl = LinearInterpolation(freshAirRatio, 0.4, 0.18, 0.6, 0.35)
            Case 0.6 To 0.8     : ProportionOfMaxFanPowerSpeedControl = LinearInterpolation(freshAirRatio, 0.6, 0.35, 0.8, 0.65)
            Case 0.8 To 1.0     : ProportionOfMaxFanPowerSpeedControl = LinearInterpolation(freshAirRatio, 0.8, 0.65, 1.0, 1.0)
            Case Else           : Throw New ArgumentException("As the fresh air rates are both positive, and FAR_Max is bigger than FAR_dc, the ratio must be between 0 and 1 inclusive.")
        End Select
    End Function

    'Default Constructor
    Sub New()
        AirFlowRegulation = New BRUKLAirFlowRegulationType(AirFlowRegulationType.DamperControl)
        DCType = New BRUKLDemandControlType(DemandControlType.None)
    End Sub

    Sub New(ByVal airFlowReg As AirFlowRegulationType, ByVal demandControl As DemandControlType)
        AirFlowRegulation = New BRUKLAirFlowRegulationType(airFlowReg)
        DCType = New BRUKLDemandControlType(demandControl)
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        With node
            ' Writes the demand control type before the regulation type, each under its own name;
            ' the derived coefficient is not written.
            .Serialise(Of BRUKLDemandControlType)("DemandControlType", DCType)
            .Serialise(Of BRUKLAirFlowRegulationType)("AirFlowRegulationType", AirFlowRegulation)
        End With
    End Sub

#End Region

End Class
Public Class BRUKLDemandControlType
    Implements IXmlSerialise
#Region "Properties"
    Public Property Type As DemandControlType = DemandControlType.None
    Public ReadOnly Property Coefficient As Double
        Get
            Return DemandControlCoeffLookup(Type)
        End Get
    End Property
#End Region
#Region "Methods"
    Public Overrides Function ToString() As String
        Return DemandControlTypeToString(Type)
    End Function

    ''' <summary>
    ''' Gas sensor 0.95, occupancy sensor 0.85, enhanced natural ventilation 0.5; None and any
    ''' unlisted value give 0, which leaves the fresh air rate at its maximum.
    ''' </summary>
    Private Function DemandControlCoeffLookup(ByVal dcType As DemandControlType) As Double
        Select Case dcType
            Case DemandControlType.None             : DemandControlCoeffLookup = 0.0
            Case DemandControlType.ControlOccupancySensor   : DemandControlCoeffLookup = 0.85
            Case DemandControlType.ControlGasSensor     : DemandControlCoeffLookup = 0.95
            Case DemandControlType.EnhancedNaturalVentilation : DemandControlCoeffLookup = 0.5
            Case Else : DemandControlCoeffLookup = 0.0
        End Select
    End Function

    Private Function DemandControlTypeToString(ByVal type As DemandControlType) As String
        DemandControlTypeToString = ""
        Select Case type
            Case DemandControlType.None                  : DemandControlTypeToString = "None"
            Case DemandControlType.ControlGasSensor           : DemandControlTypeToString = "Control based on gas sensor"
            Case DemandControlType.ControlOccupancySensor     : DemandControlTypeToString = "Control based on occupancy density"
            Case DemandControlType.EnhancedNaturalVentilation : DemandControlTypeToString = "Enhanced natural ventilation"
        End Select
    End Function
    'Default Constructor
    Sub New()

    End Sub

    Sub New(ByVal value As DemandControlType)
        Type = value
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        With node
            .SerialiseEnum("value", Type)
        End With
    End Sub
#End Region

End Class
