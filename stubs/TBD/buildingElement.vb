' Stand-in for the host's TBD type library: a building element (type, colour, width, its construction and aperture type).
<DataContract(IsReference:=True)>
Public Class buildingElement
    <DataMember> Public Property name As String = ""
    <DataMember> Public Property BEType As Integer
    <DataMember> Public Property colour As UInteger
    <DataMember> Public Property ghost As Boolean
    <DataMember> Public Property width As Single
    <DataMember> Private constructionField As Construction
    <DataMember> Private apertureField As ApertureType

    Public Sub AssignConstruction(c As Construction)
        constructionField = c
    End Sub

    Public Function GetConstruction() As Construction
        Return constructionField
    End Function

    Public Sub AssignApertureType(a As ApertureType)
        apertureField = a
    End Sub
End Class
