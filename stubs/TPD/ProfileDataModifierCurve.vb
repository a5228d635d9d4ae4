' Stand-in for the host's TPD type library: a curve modifier of a profile value.
Public Class ProfileDataModifierCurve
    Friend ReadOnly Parameters As New SortedDictionary(Of Integer, Double)
    Friend ReadOnly Variables As New SortedDictionary(Of Integer, tpdProfileDataVariableType)
    Public Property Multiplier As tpdProfileDataModifierMultiplier
    Public Property CurveType As tpdProfileDataCurveType

    Public Sub SetParameter(index As Integer, value As Double)
        Parameters(index) = value
    End Sub

    Public Sub SetVariable(index As Integer, variable As tpdProfileDataVariableType)
        Variables(index) = variable
    End Sub
End Class
