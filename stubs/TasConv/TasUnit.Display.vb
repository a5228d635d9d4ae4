' Stand-in for the host's TasConv type library: one unit of one system, giving its name.
Partial Public Class TasUnit
    ''' <summary>A value in SI units of unit type unitType, shown in the user's general system.</summary>
    Public Sub Init(value As Double, unitType As Integer)
        systemField = -1
        unitTypeField = unitType
        siValueField = value
    End Sub

    ''' <summary>The value in the user's general system followed by its unit, e.g. "0.1 m/s".</summary>
    Public Function GetDisplayString() As String
        Return GetDisplayVal().ToString("G7") & " " & GetUnitString()
    End Function
End Class
