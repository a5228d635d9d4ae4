' Stand-in for the host's TBD type library: the zone's interface, under the name callers declare it with.
Public Interface IZone
End Interface
