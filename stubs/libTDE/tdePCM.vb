' Stand-in for the host's libTDE type library: one phase-change element record of a setup file (the element, its insertion layers, the parts it is split into, its state).
<DataContract(IsReference:=True)>
Public Class tdePCM
    <DataMember> Public Property name As String = ""
    <DataMember> Public Property displayName As String = ""
    <DataMember> Public Property guid As String = ""
    <DataMember> Public Property innerBEGuid As String = ""
    <DataMember> Public Property outerBEGuid As String = ""
    <DataMember> Public Property centralBEGuid As String = ""
    <DataMember> Public Property splitConName As String = ""
    <DataMember> Public Property splitLayer1 As Integer
    <DataMember> Public Property splitLayer2 As Integer
    <DataMember> Public Property numPCMlayers1 As Integer
    <DataMember> Public Property numPCMlayers2 As Integer
    <DataMember> Public Property spaceHeight1 As Double
    <DataMember> Public Property spaceHeight2 As Double
    <DataMember> Public Property convectionCoefficient As Double
    <DataMember> Public Property twoInsertionPoints As Boolean
    <DataMember> Public Property built As Boolean
End Class
