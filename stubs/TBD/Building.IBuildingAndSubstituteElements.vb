' Stand-in for the host's TBD type library: the IBuilding members 004 calls.
Partial Public Class Building

    Private Function IBuilding_GetZoneGroup(index As Integer) As ZoneGroup Implements IBuilding.GetZoneGroup
        Return GetZoneGroup(index)
    End Function

    Private Function IBuilding_GetSurfaceOutputSpec(index As Integer) As SurfaceOutputSpec Implements IBuilding.GetSurfaceOutputSpec
        Return GetSurfaceOutputSpec(index)
    End Function

    Private Function IBuilding_GetHeatingDesignDay(index As Integer) As HeatingDesignDay Implements IBuilding.GetHeatingDesignDay
        Return GetHeatingDesignDay(index)
    End Function

    Private Function IBuilding_GetCoolingDesignDay(index As Integer) As CoolingDesignDay Implements IBuilding.GetCoolingDesignDay
        Return GetCoolingDesignDay(index)
    End Function

    Private ReadOnly Property IBuilding_GUID As String Implements IBuilding.GUID
        Get
            Return GUID
        End Get
    End Property
    <DataMember> Private substituteElementsField As List(Of SubstituteElement)

    Public Function GetSubstituteElement(index As Integer) As SubstituteElement
        If substituteElementsField Is Nothing OrElse index < 0 OrElse index >= substituteElementsField.Count Then Return Nothing
        Return substituteElementsField(index)
    End Function
End Class
