' Stand-in for the host's TBD type library: a profile (type, value, factor, setback, function string, schedule, hourly values).
<DataContract(IsReference:=True)>
Public Class profile
    <DataMember> Friend Kind As Integer
    <DataMember> Private typeField As ProfileTypes = ProfileTypes.Hourly
    <DataMember> Private valueField As Single
    <DataMember> Private factorField As Single = 1
    <DataMember> Private setbackValueField As Single
    <DataMember> Private functionField As String = ""
    <DataMember> Private scheduleField As schedule
    ' hour values, 1-based: 1..24 for a day, 1..12 for months, 1..8760 for a year
    Private valuesField As Single() = New Single(8760) {}

    ' saved as one line of the values up to the last non-zero one
    <DataMember(Name:="values")>
    Private Property ValuesText As String
        Get
            Dim last As Integer = Array.FindLastIndex(valuesField, Function(v) v <> 0)
            Return String.Join(" ", valuesField.Skip(1).Take(Math.Max(last, 0)).Select(Function(v) v.ToString("R", Globalization.CultureInfo.InvariantCulture)))
        End Get
        Set(text As String)
            valuesField = New Single(8760) {}
            Dim parts As String() = If(text, "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 0 To parts.Length - 1
                valuesField(i + 1) = Single.Parse(parts(i), Globalization.CultureInfo.InvariantCulture)
            Next
        End Set
    End Property

    Public Property type As ProfileTypes
        Get
            Return typeField
        End Get
        Set(value As ProfileTypes)
            typeField = value
        End Set
    End Property

    Public Property value As Single
        Get
            Return valueField
        End Get
        Set(v As Single)
            valueField = v
        End Set
    End Property

    Public Property factor As Single
        Get
            Return factorField
        End Get
        Set(v As Single)
            factorField = v
        End Set
    End Property

    Public Property setbackValue As Single
        Get
            Return setbackValueField
        End Get
        Set(v As Single)
            setbackValueField = v
        End Set
    End Property

    Public Property [function] As String
        Get
            Return functionField
        End Get
        Set(v As String)
            functionField = v
        End Set
    End Property

    Public Property schedule As schedule
        Get
            Return scheduleField
        End Get
        Set(v As schedule)
            scheduleField = v
        End Set
    End Property

    Default Public Property hourlyValues(index As Integer) As Single
        Get
            Return valuesField(index)
        End Get
        Set(v As Single)
            valuesField(index) = v
        End Set
    End Property

    ''' <summary>Highest (or lowest) value the profile reaches, factor included.</summary>
    Public Function GetExtremeValue(highest As Boolean) As Single
        Dim vals As IEnumerable(Of Single)
        Select Case typeField
            Case ProfileTypes.ticNoProfile
                Return 0
            Case ProfileTypes.Daily, ProfileTypes.DailyChangeToKeepValue
                vals = valuesField.Skip(1).Take(24)
            Case ProfileTypes.Monthly, ProfileTypes.MonthlyChangeToKeepValue
                vals = valuesField.Skip(1).Take(12)
            Case ProfileTypes.ticYearlyProfile
                vals = valuesField.Skip(1)
            Case Else
                If scheduleField IsNot Nothing Then
                    vals = {valueField, setbackValueField}
                Else
                    vals = {valueField}
                End If
        End Select
        Return If(highest, vals.Max(), vals.Min()) * factorField
    End Function

    Friend Function Copy() As profile
        Dim c As profile = CType(MemberwiseClone(), profile)
        c.valuesField = CType(valuesField.Clone(), Single())
        Return c
    End Function

    ''' <summary>The 8760 hour values, as an Array indexed 1 to 8760.</summary>
    Public Function GetYearlyValues() As Array
        Dim values As Array = Array.CreateInstance(GetType(Single), {8760}, {1})
        For h = 1 To 8760
            values.SetValue(valuesField(h), h)
        Next
        Return values
    End Function

    ''' <summary>Takes hour values indexed 1 to 8760 (index 0 unused).</summary>
    Public Sub SetYearlyValues(values As Single())
        For h = 1 To Math.Min(8760, values.Length - 1)
            valuesField(h) = values(h)
        Next
    End Sub
End Class
