' Stand-in for the host's TasConv type library: a unit's value taken in its own units and read back in SI (for 039).
Partial Public Class TasUnit
    ' Takes a value in this unit's system and keeps it in SI.
    Public Sub SetDisplayVal(value As Double)
        siValueField = New TasConverter().GetValueByValue(value, unitTypeField, systemField, 0)
    End Sub

    Public Function GetSIVal() As Double
        Return siValueField
    End Function
End Class
