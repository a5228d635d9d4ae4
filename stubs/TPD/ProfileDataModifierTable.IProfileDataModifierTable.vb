' Stand-in for the host's TPD type library: a table modifier of a profile value (up to three variables: axis values, data values).
Partial Public Class ProfileDataModifierTable
    Implements IProfileDataModifierTable

    Private Sub IProfileDataModifierTable_AddPoint(x As Double, y As Double) Implements IProfileDataModifierTable.AddPoint
        Me.AddPoint(x, y)
    End Sub

    Private Property IProfileDataModifierTable_Multiplier As tpdProfileDataModifierMultiplier Implements IProfileDataModifierTable.Multiplier
        Get
            Return Me.Multiplier
        End Get
        Set(value As tpdProfileDataModifierMultiplier)
            Me.Multiplier = value
        End Set
    End Property

    Private Sub IProfileDataModifierTable_Clear() Implements IProfileDataModifierTable.Clear
        Me.Clear()
    End Sub
End Class
