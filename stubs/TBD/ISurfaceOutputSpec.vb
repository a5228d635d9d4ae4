' Stand-in for the host's TBD type library: a surface output spec's interface, under the name 004 casts to.
Public Interface ISurfaceOutputSpec
    ReadOnly Property name As String
    ReadOnly Property solarGain As Integer
    ReadOnly Property dryBulbTemp As Integer
    Function GetSurface(index As Integer) As zoneSurface
End Interface
