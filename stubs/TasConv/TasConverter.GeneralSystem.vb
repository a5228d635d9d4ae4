' Stand-in for the host's TasConv type library: converts values between the SI system (0) and the IP system (1).
Partial Public Class TasConverter
    ''' <summary>Text typed in the user's general system, as an SI value.</summary>
    Public Function GetValueByString(value As String, unitType As Integer) As Double
        Return GetValueByString(value, unitType, -1, 0)
    End Function

    ''' <summary>An SI value as text in the user's general system.</summary>
    Public Function GetStringByValue(value As Double, unitType As Integer) As String
        Return GetStringByValue(value, unitType, 0, -1)
    End Function

    ''' <summary>The unit code of a quantity in the user's general system (the codes name the quantity).</summary>
    Public Function GetUnitMeasure(unitType As Integer) As Integer
        Return unitType
    End Function

    ''' <summary>The unit's name in the user's general system.</summary>
    Public Function GetUnitString(unitType As Integer) As String
        Return UnitTable.Name(unitType, GetGeneralSystem())
    End Function
End Class
