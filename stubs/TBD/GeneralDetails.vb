' Stand-in for the host's TBD type library: the building's general details (preconditioning days, terrain type, wind-pressure coefficients file).
<DataContract(IsReference:=True)>
Public Class GeneralDetails
    <DataMember> Public Property numPreconDays As Integer = 10
    <DataMember> Public Property TerrainType As Integer
    ''' <summary>The name of the wind-pressure coefficients file beside the TBD ("" for none).</summary>
    <DataMember> Public Property windPressureCoeffFile As String = ""
End Class
