' Stand-in for the host's TasConv type library: converts values between the SI system (0) and the IP system (1).
' System -1 means the user's general system, read from the host's settings (HKCU\Software\CYDAFEN\TasManager\Units, value "System"; absent = SI).
Public Class TasConverter
    Implements ITasConverter

    Public Function GetGeneralSystem() As Short Implements ITasConverter.GetGeneralSystem
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CYDAFEN\TasManager\Units")
            If key Is Nothing Then Return 0
            Return CShort(If(CInt(key.GetValue("System", 0)) = 1, 1, 0))
        End Using
    End Function

    Public Function GetValueByValue(value As Double, unitType As Integer, fromSystem As Integer, toSystem As Integer) As Double Implements ITasConverter.GetValueByValue
        Dim fromSys As Integer = If(fromSystem = -1, GetGeneralSystem(), fromSystem)
        Dim toSys As Integer = If(toSystem = -1, GetGeneralSystem(), toSystem)
        If fromSys = toSys Then Return value
        If toSys = 1 Then Return UnitTable.ToIP(value, unitType)
        Return UnitTable.FromIP(value, unitType)
    End Function

    Public Function GetValueByString(value As String, unitType As Integer, fromSystem As Integer, toSystem As Integer) As Double Implements ITasConverter.GetValueByString
        Return GetValueByValue(Double.Parse(value, Globalization.CultureInfo.CurrentCulture), unitType, fromSystem, toSystem)
    End Function
End Class
