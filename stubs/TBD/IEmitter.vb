' Stand-in for the host's TBD type library: an emitter's interface, under the name 004 casts to.
Public Interface IEmitter
    Function GetProfile() As profile
End Interface
