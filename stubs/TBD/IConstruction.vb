' Stand-in for the host's TBD type library: the construction's interface, under the name callers declare it with (its layers and their widths, 1-based).
Public Interface IConstruction
    ReadOnly Property materials(index As Integer) As material
    ReadOnly Property materialWidth(index As Integer) As Single
End Interface
