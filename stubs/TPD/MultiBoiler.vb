' Stand-in for the host's TPD type library: MultiBoiler (plant component).
Public Class MultiBoiler
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property Duty As New SizedVariable
    Public Property DesignPressureDrop As Double
    Public Property Multiplicity As Integer
    Public Property ManufacturerName As String = ""
    Public Property ProductName As String = ""
    Public Property ManufacturerLogo As Integer

    Private ReadOnly _efficiencies As New Dictionary(Of Integer, ProfileData)
    Private ReadOnly _percentages As New Dictionary(Of Integer, Double)

    Public Function GetBoilerEfficiency(index As Integer) As ProfileData
        If Not _efficiencies.ContainsKey(index) Then _efficiencies(index) = New ProfileData
        Return _efficiencies(index)
    End Function

    Public Sub SetBoilerPercentage(index As Integer, percentage As Double)
        _percentages(index) = percentage
    End Sub

    Public Function GetBoilerPercentage(index As Integer) As Double
        Dim v As Double
        _percentages.TryGetValue(index, v)
        Return v
    End Function

    ''' <summary>The boilers' efficiencies and percentages as the stand-in saves them (index, percentage, efficiency value, Lua modifiers; tab-separated lines); set to rebuild them.</summary>
    Public Property BoilersText As String
        Get
            Dim indices = _efficiencies.Keys.Union(_percentages.Keys).OrderBy(Function(i) i).ToArray()
            If indices.Length = 0 Then Return Nothing
            Dim inv = Global.System.Globalization.CultureInfo.InvariantCulture
            Return String.Join(vbLf, indices.Select(Function(i) i.ToString(inv) & vbTab & GetBoilerPercentage(i).ToString("R", inv) & vbTab & GetBoilerEfficiency(i).Value.ToString("R", inv) & vbTab & GetBoilerEfficiency(i).LuaModifiersText))
        End Get
        Set(value As String)
            _efficiencies.Clear()
            _percentages.Clear()
            Dim inv = Global.System.Globalization.CultureInfo.InvariantCulture
            For Each line In If(value, "").Split(New Char() {ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
                Dim parts = line.Split(ChrW(9))
                Dim index = Integer.Parse(parts(0), inv)
                SetBoilerPercentage(index, Double.Parse(parts(1), inv))
                GetBoilerEfficiency(index).Value = Double.Parse(parts(2), inv)
                GetBoilerEfficiency(index).LuaModifiersText = If(parts.Length > 3, parts(3), Nothing)
            Next
        End Set
    End Property
End Class
