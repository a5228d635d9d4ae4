' Stand-in for the host's libTDE type library: the contents of a setup file (the TBD it belongs to and its phase-change element records).
<DataContract(IsReference:=True)>
Public Class tdeDoc
    <DataMember> Public Property TBDguid As String = ""
    <DataMember> Public Property TBDpath As String = ""
    <DataMember> Public Property TBDname As String = ""
    <DataMember> Public Property PCMCollection As New Collection(Of tdePCM)
End Class
