' Stand-in for the host's TBD type library: a substitute of a building element (the element that stands in for it).
<DataContract(IsReference:=True)>
Public Class SubstituteElement
    <DataMember> Private elementField As buildingElement

    Public Sub New(element As buildingElement)
        elementField = element
    End Sub

    Public Function GetSubstituteElement() As buildingElement
        Return elementField
    End Function
End Class
