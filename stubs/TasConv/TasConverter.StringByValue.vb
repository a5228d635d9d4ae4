' Stand-in for the host's TasConv type library: converts values between the SI system (0) and the IP system (1).
Partial Public Class TasConverter
    ''' <summary>The converted value as text (general number format of the current culture).</summary>
    Public Function GetStringByValue(value As Double, unitType As Integer, fromSystem As Integer, toSystem As Integer) As String
        Return GetValueByValue(value, unitType, fromSystem, toSystem).ToString(Globalization.CultureInfo.CurrentCulture)
    End Function
End Class
