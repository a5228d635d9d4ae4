' Stand-in for the host's TBD type library: the rest of WeatherYear as 030 uses it (a checksum of its hourly data).
Partial Public Class WeatherYear
    ''' <summary>A hex digest of the hourly data, equal for years holding the same values.</summary>
    Public Function CalculateDataChecksum() As String
        Using md5 = System.Security.Cryptography.MD5.Create()
            Dim bytes As New List(Of Byte)
            For Each s In Series
                For Each v In s
                    bytes.AddRange(BitConverter.GetBytes(v))
                Next
            Next
            Return BitConverter.ToString(md5.ComputeHash(bytes.ToArray())).Replace("-", "").ToLowerInvariant()
        End Using
    End Function
End Class
