' Stand-in for the host's TBD type library: an internal gain's interface, under the name 004 casts to.
Public Interface IInternalGain
    ReadOnly Property activityID As Integer
    Function GetProfile(kind As Integer) As profile
End Interface
