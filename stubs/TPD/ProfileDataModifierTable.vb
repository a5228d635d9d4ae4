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

    ''' <summary>The table's variables, sizes, axis and data values, as the stand-in saves them.</summary>
    Friend Function ToXml(path As String) As XElement
        Dim inv = Global.System.Globalization.CultureInfo.InvariantCulture
        Return New XElement("Table", New XAttribute("n", path), New XAttribute("name", Name), New XAttribute("multiplier", Multiplier.ToString()),
            New XAttribute("size", String.Join(" ", _size)),
            _variables.Select(Function(kv) New XElement("V", New XAttribute("axis", kv.Key), kv.Value.ToString())),
            _axis.Select(Function(kv) New XElement("A", New XAttribute("axis", kv.Key.Item1), New XAttribute("i", kv.Key.Item2), kv.Value.ToString("R", inv))),
            _data.Select(Function(kv) New XElement("D", New XAttribute("i", kv.Key.Item1 & " " & kv.Key.Item2 & " " & kv.Key.Item3), kv.Value.ToString("R", inv))))
    End Function

    Friend Sub FromXml(el As XElement)
        Dim inv = Global.System.Globalization.CultureInfo.InvariantCulture
        Clear()
        _variables.Clear()
        Name = CStr(el.Attribute("name"))
        Multiplier = CType([Enum].Parse(GetType(tpdProfileDataModifierMultiplier), CStr(el.Attribute("multiplier"))), tpdProfileDataModifierMultiplier)
        _size = CStr(el.Attribute("size")).Split(" "c).Select(Function(x) Integer.Parse(x, inv)).ToArray()
        For Each v In el.Elements("V")
            _variables(CInt(v.Attribute("axis"))) = CType([Enum].Parse(GetType(tpdProfileDataVariableType), v.Value), tpdProfileDataVariableType)
        Next
        For Each a In el.Elements("A")
            _axis(Tuple.Create(CInt(a.Attribute("axis")), CInt(a.Attribute("i")))) = Double.Parse(a.Value, inv)
        Next
        For Each d In el.Elements("D")
            Dim i = CStr(d.Attribute("i")).Split(" "c).Select(Function(x) Integer.Parse(x, inv)).ToArray()
            _data(Tuple.Create(i(0), i(1), i(2))) = Double.Parse(d.Value, inv)
        Next
    End Sub
End Class
