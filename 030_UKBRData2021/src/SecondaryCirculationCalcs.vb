''' <summary>
''' Estimates default secondary circulation figures in two steps: loop length from the area served,
''' then pump power from that loop length.
''' </summary>
Public Class SecondaryCirculationCalcs

    ''' <summary>
    ''' Example: 400 m² served gives √400 × 4 = 80.
    ''' </summary>
    Public Shared Function DefaultSecondaryCirculationLoopLength(ByVal areaServedByHWS As Double) As Double

        If areaServedByHWS < 0 Then Throw New ArgumentException("areaServedByHWS cannot be negative")

        Return Math.Sqrt(areaServedByHWS) * 4

    End Function

    Public Shared Function DefaultSecondaryCirculationPumpPower(ByVal loopLength As Double) As Double

        ' Zero is allowed; a 0 loop still gives 42 / 500 = 0.084.
        If loopLength < 0 Then Throw New ArgumentException("loopLength cannot be negative")

        ' Example: an 80 loop gives (0.25 × 80 + 42) / 500 = 0.124.
        Return (0.25 * loopLength + 42.0) / 500

    End Function

End Class
