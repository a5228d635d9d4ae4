' Stand-in for the host's TBD type library: the rest of InternalCondition as 030 uses it (its zones, a checksum of its data).
Partial Public Class InternalCondition
    <DataMember> Private zonesField As New List(Of zone)

    ''' <summary>The zones the condition is assigned to, 0-based; Nothing past the last one.</summary>
    Public Function GetZone(index As Integer) As zone
        If zonesField Is Nothing OrElse index < 0 OrElse index >= zonesField.Count Then Return Nothing
        Return zonesField(index)
    End Function

    Friend Sub JoinZone(z As zone, join As Boolean)
        If zonesField Is Nothing Then zonesField = New List(Of zone)
        zonesField.Remove(z)
        If join Then zonesField.Add(z)
    End Sub

    ''' <summary>A hex digest of the condition's gains and thermostat data, equal for conditions holding the same values.</summary>
    Public Function CalculateDataChecksum() As String
        Dim ms As New IO.MemoryStream()
        Dim ser As New DataContractSerializer(GetType(Object()), {GetType(InternalGain), GetType(Thermostat)})
        ser.WriteObject(ms, New Object() {GetInternalGain(), GetThermostat()})
        Using md5 = System.Security.Cryptography.MD5.Create()
            Return BitConverter.ToString(md5.ComputeHash(ms.ToArray())).Replace("-", "")
        End Using
    End Function
End Class
