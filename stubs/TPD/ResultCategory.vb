' Stand-in for the host's TPD type library: one consumption of the energy centre (its category, name and hourly results in series 1),
' as a simulation leaves it; the results sets list these.
Public Class ResultCategory
    Inherits TPDComponentBase

    Public Property CategoryType As tpdResultCategory
End Class
