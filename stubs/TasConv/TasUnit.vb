' Stand-in for the host's TasConv type library: one unit of one system, giving its name.
Public Class TasUnit
    Private systemField As Integer
    Private unitTypeField As Integer

    Public Function GetUnitString() As String
        Return UnitTable.Name(unitTypeField, If(systemField = -1, New TasConverter().GetGeneralSystem(), systemField))
    End Function

    Private siValueField As Double

    ' Takes a value in SI units.
    Public Sub SetSIVal(value As Double)
        siValueField = value
    End Sub

    ' The value last set, in this unit's system (SI as given, IP converted; -1 = the user's general system).
    Public Function GetDisplayVal() As Double
        Return New TasConverter().GetValueByValue(siValueField, unitTypeField, 0, systemField)
    End Function
End Class
