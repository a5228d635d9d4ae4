''' <summary>
''' Computes a fan power density by multiplying airflow rates by specific fan powers. After
''' rejecting negative inputs, it picks one of five formulas from the equation selector; an
''' extract-only variant multiplies the exhaust rate by the SFP.
''' </summary>
Public Class SBEMFanPowerDensity


    Public Shared Function CalculateFanPowerDensity(ByVal eq As FPSEquation, ByVal freshAir As Double, ByVal scr As Double, ByVal SFP_Central As Double, ByVal SFP_Terminal As Double) As Double

        If freshAir < 0 Then Throw New ArgumentException(String.Format("freshAir cannot be negative. EnteredValue: {0}", freshAir))
        If scr < 0 Then Throw New ArgumentException(String.Format("scr cannot be negative. EnteredValue: {0}", scr))
        If SFP_Central < 0 Then Throw New ArgumentException(String.Format("SFP_Central cannot be negative. EnteredValue: {0}", SFP_Central))
        If SFP_Terminal < 0 Then Throw New ArgumentException(String.Format("SFP_Terminal cannot be negative. EnteredValue: {0}", SFP_Terminal))

        ' SFP_Terminal is used only by FPS1, and an unrecognised selector returns 0 instead of
        ' throwing.
        Select Case eq

            Case FPSEquation.FPS1
                Return FPS1Equation(freshAir, scr, SFP_Central, SFP_Terminal)

            Case FPSEquation.FPS2
                Return FPS2Equation(freshAir, scr, SFP_Central)

            Case FPSEquation.FPS3
                Return FPS3Equation(freshAir, scr, SFP_Central)

            Case FPSEquation.FPS4
                Return FPS4Equation(freshAir, SFP_Central)

            Case FPSEquation.FPS5
                Return FPS5Equation(freshAir, SFP_Central)

            Case Else
                Return 0
        End Select

    End Function

    Public Shared Function CalculateExtractOnlyFanPowerDensity(ByVal exhaustRate As Double, ByVal SFP As Double) As Double

        If exhaustRate < 0 Then Throw New ArgumentException(String.Format("exhaustRate cannot be negative. EnteredValue: {0}", exhaustRate))
        If SFP < 0 Then Throw New ArgumentException(String.Format("SFP cannot be negative. EnteredValue: {0}", SFP))

        Return exhaustRate * SFP

    End Function


    Private Shared Function FPS1Equation(ByVal freshAir As Double, ByVal scr As Double, ByVal SFP_Central As Double, ByVal SFP_Terminal As Double) As Double
        ' Each rate uses its own SFP: fresh 2, scr 3, central 1.5 and terminal 0.5 give 3 + 1.5 =
        ' 4.5.
        Return freshAir * SFP_Central + scr * SFP_Terminal
    End Function

    Private Shared Function FPS2Equation(ByVal freshAir As Double, ByVal scr As Double, ByVal SFP_Central As Double) As Double
        ' Whichever of the two rates is larger is multiplied by the central SFP.
        Return Math.Max(freshAir, scr) * SFP_Central
    End Function

    Private Shared Function FPS3Equation(ByVal freshAir As Double, ByVal scr As Double, ByVal SFP_Central As Double) As Double
        ' The secondary circulation is cut to a fifth before the comparison: fresh 2, scr 15 and
        ' central 1.5 give max(2, 3) × 1.5 = 4.5.
        Return FPS2Equation(freshAir, scr / 5, SFP_Central)
    End Function


    Private Shared Function FPS4Equation(ByVal freshAir As Double, ByVal SFP_Central As Double) As Double
        Return freshAir * SFP_Central
    End Function

    Private Shared Function FPS5Equation(ByVal freshAir As Double, ByVal SFP_Central As Double) As Double
        ' The fresh-air-only result is scaled to 85%, for example 2 × 1.5 × 0.85 = 2.55.
        Return FPS4Equation(freshAir, SFP_Central) * 0.85
    End Function
End Class
