' Supplies fixed specific fan power (SFP) values and turns them into fan power densities by
' multiplying them by air flow rates. The central SFP depends on whether the system heats and
' cools the air and whether a HEPA filter is fitted. The heat/cool/vent methods work out two
' candidate densities with the private equations and return the smaller one. Extract fan densities
' reuse the per-type SFP lookup. No value in the class changes after construction.
Imports TPDx2021

Public Class NotionalAuxiliary2021
    Implements INotionalAuxiliary

    Private Const _SFPCentralNoHeatCoolVent As Double = 0.9

    Private Const _SFPCentralHeatCoolVent As Double = 1.8

    Private Const _SFPTerminal As Double = 0.3

    ''' <summary>
    ''' Set from the terminal constant and exposed only through the read-only property; nothing in
    ''' this class reassigns it.
    ''' </summary>
    Private _NotionalTerminalSFP As Double = _SFPTerminal

    Public ReadOnly Property NotionalTerminalSFP As Double Implements INotionalAuxiliary.NotionalTerminalSFP
        Get
            Return _NotionalTerminalSFP
        End Get
    End Property

    ''' <summary>
    ''' Returns a Double boxed as Object, so callers assign it to a Double or pass it through CDbl
    ''' before using it in arithmetic.
    ''' </summary>
    Public Function NotionalHeatCoolVentSystemCentralSFP(hasHEPAFilter As Boolean) As Object Implements INotionalAuxiliary.NotionalHeatCoolVentSystemCentralSFP
        If hasHEPAFilter Then
            Return 2.8 ' 2 + 0.8
        Else
            Return _SFPCentralHeatCoolVent
        End If
    End Function

    ''' <summary>
    ''' With a HEPA filter the result is 1.9, which is 1.0 above the 0.9 used without one.
    ''' </summary>
    Public Function NotionalNoHeatCoolVentSystemCentralSFP(hasHEPAFilter As Boolean) As Object Implements INotionalAuxiliary.NotionalNoHeatCoolVentSystemCentralSFP
        If hasHEPAFilter Then
            Return 1.9
        Else
            Return _SFPCentralNoHeatCoolVent
        End If
    End Function

    Public Function GetNotionalExtractFanSFP(extractFanType As tpdxEnums.ExtractFanType) As Double Implements INotionalAuxiliary.GetNotionalExtractFanSFP
        Select Case extractFanType
            Case tpdxEnums.ExtractFanType.CentrifugalConstrained
                Return 0.4
            Case tpdxEnums.ExtractFanType.Centrifugal
                Return 0.6
            Case tpdxEnums.ExtractFanType.Axial
                ' An axial fan has zero SFP, so its extract fan power density is zero at any flow
                ' rate.
                Return 0.0
            Case Else
                Throw New NotImplementedException
        End Select
    End Function

    ''' <summary>
    ''' Reuses the SFP constants as densities: NAV gives 0, a terminal fan gives 0.3 and central
    ''' supply gives 0.9.
    ''' </summary>
    Public Function GetNotionalPumpPowerDensity(pumpPowerType As enumPumpPower) As Double Implements INotionalAuxiliary.GetNotionalPumpPowerDensity
        Select Case pumpPowerType
            Case enumPumpPower.NAV
                Return 0.0
            Case enumPumpPower.TERMINALFAN
                Return _SFPTerminal
            Case enumPumpPower.CENTRALSUPPLY
                Return _SFPCentralNoHeatCoolVent
            Case Else
                Throw New NotImplementedException
        End Select
    End Function

    Public Function GetNotionalExtractFanFanPowerDensity(extractType As tpdxEnums.ExtractFanType, flowRate As Double) As Double Implements INotionalAuxiliary.GetNotionalExtractFanFanPowerDensity
        ' For example, a centrifugal fan at flow rate 2 gives 0.6 × 2 = 1.2.
        Return GetNotionalExtractFanSFP(extractType) * flowRate
    End Function

    Public Function GetNotionalFanPowerDensityHeatCoolVentSystems(freshAirRate As Double, scr As Double, hasHEPAFilter As Boolean) As Double Implements INotionalAuxiliary.GetNotionalFanPowerDensityHeatCoolVentSystems
        ' Negative inputs throw before any arithmetic runs; zero is allowed and, with no HEPA
        ' filter, gives a density of zero.
        If freshAirRate < 0.0 Then Throw New ArgumentException("freshAirRate must be bigger than or equal to zero")
        If scr < 0.0 Then Throw New ArgumentException("scr must be bigger than or equal to zero")

        Dim SFPCentral As Double = NotionalHeatCoolVentSystemCentralSFP(hasHEPAFilter)

        Dim FPS1 = FPS1Equation(freshAirRate, SFPCentral, scr, _SFPTerminal)
        Dim FPS2 = FPS2Equation(freshAirRate, scr, SFPCentral)

        ' Example with no HEPA filter (central SFP 1.8): fresh air 1 and scr 2 give FPS1 = 1×1.8 +
        ' 2×0.3 = 2.4 and FPS2 = 2×1.8 = 3.6, so the result is 2.4; fresh air 2 and scr 1 give
        ' FPS1 = 3.9 and FPS2 = 3.6, so the result is 3.6.
        Return Math.Min(FPS1, FPS2)

    End Function

    Public Function GetNotionalFanPowerDensityNoHeatCoolVentSystem(freshAirRate As Double, hasHEPAFilter As Boolean) As Double Implements INotionalAuxiliary.GetNotionalFanPowerDensityNoHeatCoolVentSystem
        If freshAirRate < 0.0 Then Throw New ArgumentException("freshAirRate must be bigger than or equal to zero")
        ' CDbl unboxes the Object result; with a HEPA filter and fresh air rate 2 this gives 1.9 ×
        ' 2 = 3.8.
        Return CDbl(NotionalNoHeatCoolVentSystemCentralSFP(hasHEPAFilter)) * freshAirRate
    End Function

    Public Function GetNotionalFanPowerDensityVRFHeatCoolVentSystems(freshAirRate As Double, scr As Double, hasHEPAFilter As Boolean) As Double Implements INotionalAuxiliary.GetNotionalFanPowerDensityVRFHeatCoolVentSystems
        If freshAirRate < 0.0 Then Throw New ArgumentException("freshAirRate must be bigger than or equal to zero")
        If scr < 0.0 Then Throw New ArgumentException("scr must be bigger than or equal to zero")

        Dim SFPCentral As Double = NotionalHeatCoolVentSystemCentralSFP(hasHEPAFilter)

        ' With the terminal SFP at zero, FPS1 is fresh air × central SFP, which can never exceed
        ' FPS2, so this method always returns fresh air × central SFP.
        Dim FPS1 = FPS1Equation(freshAirRate, SFPCentral, scr, 0)
        Dim FPS2 = FPS2Equation(freshAirRate, scr, SFPCentral)

        Return Math.Min(FPS1, FPS2)
    End Function

    ''' <summary>
    ''' Central fan power scales with fresh air, and terminal fan power scales with scr.
    ''' </summary>
    Private Function FPS1Equation(freshAirRate As Double, SFPcentral As Double, SCR As Double, SFPterminal As Double) As Double
        Return freshAirRate * SFPcentral + SCR * SFPterminal
    End Function

    Private Function FPS2Equation(freshAirRate As Double, SCR As Double, SFPcentral As Double) As Double
        ' Sizes the central fan for whichever of the two rates is larger.
        Return Math.Max(freshAirRate, SCR) * SFPcentral
    End Function


End Class
