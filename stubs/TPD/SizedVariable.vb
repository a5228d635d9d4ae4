' Stand-in for the host's TPD type library: a value that is either given or sized by the host.
Public Class SizedVariable
    Inherits ProfileData

    Public Property Type As tpdSizedVariable = tpdSizedVariable.tpdSizedVariableValue
    Public Property SizeFraction As Double = 1
End Class
