' Stand-in for the host's TBD type library: the rest of buildingElement as the PCM builders use it (identity, description, ground flag, mark for deletion).
Partial Public Class buildingElement
    <DataMember> Public Property ground As Boolean
    ''' <summary>Set to have Building.DeleteMarkedBuildingElements remove the element.</summary>
    Public Property markDelete As Boolean
End Class
