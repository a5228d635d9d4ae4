' Stand-in for the host's TBD type library: a building element's feature shade.
Partial Public Class buildingElement
    <DataMember> Private featureShadeField As FeatureShade

    Public Sub AssignFeatureShade(fs As FeatureShade)
        featureShadeField = fs
    End Sub
End Class
