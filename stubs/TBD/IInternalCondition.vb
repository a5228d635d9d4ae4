' Stand-in for the host's TBD type library: an internal condition's interface, under the name 004 casts to.
Public Interface IInternalCondition
    ReadOnly Property name As String
    Function GetInternalGain() As InternalGain
End Interface
