' Stand-in for the host's TBD type library: a day type of the calendar.
<DataContract(IsReference:=True)>
Public Class dayType
    <DataMember> Public name As String = ""
End Class
