' Stand-in for the host's TPD type library: a value with modifiers (tables, Lua code) that the host applies when it simulates.
Partial Public Class ProfileData
    Implements IProfileData

    ''' <summary>1-based; Nothing past the last.</summary>
    Public Function GetModifier(index As Integer) As Object
        Return Modifiers.ElementAtOrDefault(index - 1)
    End Function

    Public Function AddModifierCurve() As ProfileDataModifierCurve
        Dim m As New ProfileDataModifierCurve
        Modifiers.Add(m)
        Return m
    End Function

    Private Property IProfileData_Value As Double Implements IProfileData.Value
        Get
            Return Me.Value
        End Get
        Set(value As Double)
            Me.Value = value
        End Set
    End Property

    Private Sub IProfileData_ClearModifiers() Implements IProfileData.ClearModifiers
        Me.ClearModifiers()
    End Sub

    Private Function IProfileData_AddModifierTable() As ProfileDataModifierTable Implements IProfileData.AddModifierTable
        Return Me.AddModifierTable()
    End Function
End Class
