' Stand-in for the host's TBD type library: the zone's interface, under the name callers declare it with.
Partial Public Interface IZone
    ReadOnly Property GUID As String
End Interface
