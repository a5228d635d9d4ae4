' Stand-in for the host's TBD type library: a day type of the calendar.
<DataContract(IsReference:=True)>
Public Class dayType
    <DataMember> Public Property name As String = ""
    <DataMember> Public Property color As UInteger
End Class
