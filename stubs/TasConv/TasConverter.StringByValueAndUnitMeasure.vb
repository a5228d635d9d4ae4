' Stand-in for the host's TasConv type library: converts values between the SI system (0) and the IP system (1).
Partial Public Class TasConverter
    ''' <summary>The value in the system given as text in the user's general system.</summary>
    Public Function GetStringByValue(value As Double, unitType As Integer, fromSystem As Integer) As String
        Return GetStringByValue(value, unitType, fromSystem, -1)
    End Function

    ''' <summary>The unit code of a quantity in that system (-1: the user's general system); the codes name the quantity.</summary>
    Public Function GetUnitMeasure(unitType As Integer, system As Integer) As Integer
        Return unitType
    End Function
End Class
