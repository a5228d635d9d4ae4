' Stand-in for the host's TBD type library: the rest of Construction as 025 copies it from a library construction.
Partial Public Class Construction
    <DataMember> Public Property description As String = ""
    <DataMember> Public Property externalSolarAbsorptanceIntSurf As Single
    <DataMember> Public Property internalEmissivity As Single
    <DataMember> Public Property internalSolarAbsorptanceExtSurf As Single
    <DataMember> Public Property internalSolarAbsorptanceIntSurf As Single
    <DataMember> Public Property solarTransmittance As Single
    <DataMember> Public Property timeConstant As Single
    <DataMember> Public Property FFactor As Single

    ''' <summary>U-values by heat-flow index 0 to 7 (this stand-in gives the same value for each).</summary>
    Public Function GetUValue() As Object
        Dim u As Single = GetUValue(0)
        Return New Single() {u, u, u, u, u, u, u, u}
    End Function
End Class
