' Stand-in for the host's TBD type library: a feature shade (fins and overhang of a window, their sizes and offsets, and the day types it applies to).
<DataContract(IsReference:=True)>
Public Class FeatureShade
    <DataMember> Public Property name As String = ""
    <DataMember> Public Property leftFinDepth As Single
    <DataMember> Public Property leftFinOffset As Single
    <DataMember> Public Property rightFinDepth As Single
    <DataMember> Public Property rightFinOffset As Single
    <DataMember> Public Property overhangDepth As Single
    <DataMember> Public Property overhangOffset As Single
    <DataMember> Public Property surfaceHeight As Single
    <DataMember> Public Property surfaceWidth As Single
    <DataMember> Private dayTypesField As New List(Of dayType)

    Public Sub SetDayType(dt As dayType, applies As Boolean)
        dayTypesField.Remove(dt)
        If applies Then dayTypesField.Add(dt)
    End Sub
End Class
