' Stand-in for the host's TasConv type library: one unit of one system, giving its name.
Public Class TasUnit
    Private systemField As Integer
    Private unitTypeField As Integer

    Public Sub Init(system As Integer, unitType As Integer)
        systemField = system
        unitTypeField = unitType
    End Sub

    Public Function GetUnitString() As String
        Return Units.Name(unitTypeField, If(systemField = -1, New TasConverter().GetGeneralSystem(), systemField))
    End Function
End Class
