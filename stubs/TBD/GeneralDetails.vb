' Stand-in for the host's TBD type library: the building's general simulation details.
<DataContract(IsReference:=True)>
Public Class GeneralDetails
    <DataMember> Public Property numPreconDays As Integer = 10
End Class
