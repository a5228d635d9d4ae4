' Stand-in for the host's TBD type library: a day of the calendar year and its day type.
<DataContract(IsReference:=True)>
Public Class day
    <DataMember> Public Property dayType As dayType
End Class
