' Stand-in for the host's TPD type library: a table modifier of a profile value (up to three variables: axis values, data values).
Public Class ProfileDataModifierTable
    Implements IProfileDataModifierTable
    Private ReadOnly _variables As New Dictionary(Of Integer, tpdProfileDataVariableType)
    Private ReadOnly _axis As New Dictionary(Of Tuple(Of Integer, Integer), Double)
    Private ReadOnly _data As New Dictionary(Of Tuple(Of Integer, Integer, Integer), Double)
    Private _size As Integer() = {0, 0, 0}

    Public Property Name As String = ""
    Public Property Multiplier As tpdProfileDataModifierMultiplier

    Public Sub SetVariable(axis As Integer, variable As tpdProfileDataVariableType) Implements IProfileDataModifierTable.SetVariable
        _variables(axis) = variable
    End Sub

    Public Function GetVariable(axis As Integer) As tpdProfileDataVariableType
        Dim v As tpdProfileDataVariableType
        _variables.TryGetValue(axis, v)
        Return v
    End Function

    Public Sub SetSize(size1 As Integer, size2 As Integer, size3 As Integer) Implements IProfileDataModifierTable.SetSize
        _size = {size1, size2, size3}
    End Sub

    Public Function GetSize(axis As Integer) As Integer
        Return _size(axis - 1)
    End Function

    Public Sub SetAxisValue(axis As Integer, index As Integer, value As Double) Implements IProfileDataModifierTable.SetAxisValue
        _axis(Tuple.Create(axis, index)) = value
    End Sub

    Public Function GetAxisValue(axis As Integer, index As Integer) As Double
        Dim v As Double
        _axis.TryGetValue(Tuple.Create(axis, index), v)
        Return v
    End Function

    Public Sub SetDataValue(index1 As Integer, index2 As Integer, index3 As Integer, value As Double) Implements IProfileDataModifierTable.SetDataValue
        _data(Tuple.Create(index1, index2, index3)) = value
    End Sub

    Public Function GetDataValue(index1 As Integer, index2 As Integer, index3 As Integer) As Double
        Dim v As Double
        _data.TryGetValue(Tuple.Create(index1, index2, index3), v)
        Return v
    End Function

    Public Function GetAxisSize(axis As Integer) As Integer Implements IProfileDataModifierTable.GetAxisSize
        Return _size(axis - 1)
    End Function

    ''' <summary>Adds one point to a one-variable curve (axis value x, data value y).</summary>
    Public Sub AddPoint(x As Double, y As Double)
        _size(0) += 1
        If _size(1) = 0 Then _size(1) = 1
        If _size(2) = 0 Then _size(2) = 1
        SetAxisValue(1, _size(0), x)
        SetDataValue(_size(0), 1, 1, y)
    End Sub

    Public Sub Clear()
        _axis.Clear()
        _data.Clear()
        _size = {0, 0, 0}
    End Sub
End Class
