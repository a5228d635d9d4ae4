' Stand-in for the host's TBD type library: a building element seen through its interface.
Partial Public Class buildingElement
    Implements IBuildingElement

    Private Function IBuildingElement_GetConstruction() As Construction Implements IBuildingElement.GetConstruction
        Return GetConstruction()
    End Function
End Class
