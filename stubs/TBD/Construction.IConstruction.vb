' Stand-in for the host's TBD type library: a construction seen through its interface.
Partial Public Class Construction
    Implements IConstruction

    Private ReadOnly Property IConstruction_materials(index As Integer) As material Implements IConstruction.materials
        Get
            Return materials(index)
        End Get
    End Property

    Private ReadOnly Property IConstruction_materialWidth(index As Integer) As Single Implements IConstruction.materialWidth
        Get
            Return materialWidth(index)
        End Get
    End Property
End Class
