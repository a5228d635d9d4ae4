' Stand-in for the host's TasConv type library: converts values between the SI system (0) and the IP system (1).
Partial Public Class TasConverter
    ''' <summary>The value in the system given as text in the user's general system.</summary>
    Public Function GetStringByValue(value As Double, unitType As Integer, fromSystem As Integer) As String
        Return GetStringByValue(value, unitType, fromSystem, -1)
    End Function
End Class
