''' <summary>
''' Renders an ElecPowerFraction band as a compact range string.
''' </summary>
Public Module ElecPowerFractionHelperMethods

    ''' <summary>
    ''' Shows the band as text. Any other value returns "".
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToFullString(ByVal value As ElecPowerFraction) As String
        Dim result As String = ""

        ' Example: NoughtPointNinetoNoughtPointNineFive gives "0.9 to 0.95", the band between the
        ' other two labels.
        Select Case value
            Case ElecPowerFraction.GreaterThanNoughtPointNineFive
                result = ">0.95"

            Case ElecPowerFraction.LessThanNoughtPointNine
                result = "<0.9"

            Case ElecPowerFraction.NoughtPointNinetoNoughtPointNineFive
                result = "0.9 to 0.95"
        End Select

        Return result
    End Function

End Module
