' Stand-in for the host's TPD type library: what every object of a systems document shares
' (name, ownership, ducts/pipes around it, stored results series).
Public MustInherit Class TPDComponentBase
    Implements ITPDComponent

    Friend Id As Integer
    Friend Owner As TPDComponentBase
    ' Owned objects in order (components, zones, plant rooms, systems ...).
    Friend ReadOnly Children As New List(Of TPDComponentBase)
    ' Owned ducts and pipes.
    Friend ReadOnly Connections As New List(Of TPDComponentBase)
    ' Objects referred to but owned elsewhere (members of a refrigerant group ...).
    Friend ReadOnly Links As New List(Of TPDComponentBase)
    ' Results series: number -> hourly values (hour 1 at index 0).
    Friend ReadOnly Series As New SortedDictionary(Of Integer, Single())

    Public Property Name As String = "" Implements ITPDComponent.Name
    Public Property Description As String = "" Implements ITPDComponent.Description
    Public Property GUID As String = Global.System.Guid.NewGuid().ToString("B").ToUpperInvariant() Implements ITPDComponent.GUID
    Public Property InputPortCount As Integer = 1
    Public Property OutputPortCount As Integer = 1

    ' ---- stand-in's own API: build a document and store results -----------------------------

    Friend Function AddChild(Of T As TPDComponentBase)(item As T) As T
        item.Owner = Me
        Children.Add(item)
        Return item
    End Function

    ''' <summary>Stores an hourly results series (hour 1 first), as a simulation would.</summary>
    Public Sub SetResultsData(seriesNumber As Integer, hourlyValues As Single())
        Series(seriesNumber) = CType(hourlyValues.Clone(), Single())
    End Sub

    ' ---- results --------------------------------------------------------------------------------

    Public Function GetResultsData(period As tpdResultsPeriod, combiner As tpdCombinerType, seriesNumber As Integer, startPeriod As Integer, endPeriod As Integer) As Object Implements ITPDComponent.GetResultsData
        Dim hours As Single() = Nothing
        Series.TryGetValue(seriesNumber, hours)
        If hours Is Nothing Then hours = New Single(8759) {}
        Dim hourValue = Function(h As Integer) If(h >= 1 AndAlso h <= hours.Length, hours(h - 1), 0.0F)
        Select Case period
            Case tpdResultsPeriod.tpdResultsHour
                Dim result = Array.CreateInstance(GetType(Single), New Integer() {endPeriod - startPeriod + 1}, New Integer() {startPeriod})
                For h = startPeriod To endPeriod
                    result.SetValue(hourValue(h), h)
                Next
                Return result
            Case tpdResultsPeriod.tpdResultsPeriodAnnualDailyAverages
                Dim result = Array.CreateInstance(GetType(Single), New Integer() {endPeriod - startPeriod + 1}, New Integer() {startPeriod})
                For d = startPeriod To endPeriod
                    result.SetValue(Combine(Enumerable.Range((d - 1) * 24 + 1, 24).Select(hourValue), tpdCombinerType.tpdCombinerTypeAve), d)
                Next
                Return result
            Case tpdResultsPeriod.tpdResultsMonth
                Dim monthStart = {1, 32, 60, 91, 121, 152, 182, 213, 244, 274, 305, 335, 366}
                Dim result = Array.CreateInstance(GetType(Single), New Integer() {endPeriod - startPeriod + 1}, New Integer() {startPeriod})
                For m = startPeriod To endPeriod
                    Dim firstHour = (monthStart(m - 1) - 1) * 24 + 1
                    Dim lastHour = (monthStart(m) - 1) * 24
                    result.SetValue(Combine(Enumerable.Range(firstHour, lastHour - firstHour + 1).Select(hourValue), combiner), m)
                Next
                Return result
            Case Else
                Dim result = Array.CreateInstance(GetType(Single), New Integer() {1}, New Integer() {1})
                result.SetValue(Combine(Enumerable.Range(startPeriod, endPeriod - startPeriod + 1).Select(hourValue), combiner), 1)
                Return result
        End Select
    End Function

    Private Shared Function Combine(values As IEnumerable(Of Single), combiner As tpdCombinerType) As Single
        Select Case combiner
            Case tpdCombinerType.tpdCombinerTypeMax
                Return values.Max()
            Case tpdCombinerType.tpdCombinerTypeAve
                Return values.Average()
            Case Else
                Return values.Sum()
        End Select
    End Function

    ' ---- ducts and pipes ------------------------------------------------------------------------

    ' Ducts and pipes are owned by the system / plant room around the component.
    Friend Function ConnectionsAround() As IEnumerable(Of TPDConnectionBase)
        Dim found As New List(Of TPDConnectionBase)
        Dim c As TPDComponentBase = Me
        While c IsNot Nothing
            found.AddRange(c.Connections.OfType(Of TPDConnectionBase)())
            c = c.Owner
        End While
        Return found
    End Function

    Private Function Inputs(Of T As TPDConnectionBase)(port As Integer) As List(Of T)
        Return ConnectionsAround().OfType(Of T)().Where(Function(x) x.Downstream Is Me AndAlso x.DownstreamPort = port).ToList()
    End Function

    Private Function Outputs(Of T As TPDConnectionBase)(port As Integer) As List(Of T)
        Return ConnectionsAround().OfType(Of T)().Where(Function(x) x.Upstream Is Me AndAlso x.UpstreamPort = port).ToList()
    End Function

    Private Shared Function Item(Of T As Class)(list As List(Of T), index As Integer) As T
        If index < 1 OrElse index > list.Count Then Return Nothing
        Return list(index - 1)
    End Function

    Public Function GetInputPortCount() As Integer Implements ITPDComponent.GetInputPortCount
        Return InputPortCount
    End Function

    Public Function GetOutputPortCount() As Integer Implements ITPDComponent.GetOutputPortCount
        Return OutputPortCount
    End Function

    Public Function GetInputDuctCount(port As Integer) As Integer Implements ITPDComponent.GetInputDuctCount
        Return Inputs(Of Duct)(port).Count
    End Function

    Public Function GetOutputDuctCount(port As Integer) As Integer Implements ITPDComponent.GetOutputDuctCount
        Return Outputs(Of Duct)(port).Count
    End Function

    Public Function GetInputDuct(port As Integer, index As Integer) As Duct Implements ITPDComponent.GetInputDuct
        Return Item(Inputs(Of Duct)(port), index)
    End Function

    Public Function GetOutputDuct(port As Integer, index As Integer) As Duct Implements ITPDComponent.GetOutputDuct
        Return Item(Outputs(Of Duct)(port), index)
    End Function

    Public Function GetInputPipeCount(port As Integer) As Integer Implements ITPDComponent.GetInputPipeCount
        Return Inputs(Of Pipe)(port).Count
    End Function

    Public Function GetOutputPipeCount(port As Integer) As Integer Implements ITPDComponent.GetOutputPipeCount
        Return Outputs(Of Pipe)(port).Count
    End Function

    Public Function GetInputPipe(port As Integer, index As Integer) As Pipe Implements ITPDComponent.GetInputPipe
        Return Item(Inputs(Of Pipe)(port), index)
    End Function

    Public Function GetOutputPipe(port As Integer, index As Integer) As Pipe Implements ITPDComponent.GetOutputPipe
        Return Item(Outputs(Of Pipe)(port), index)
    End Function

    ''' <summary>The plant room the object stands in.</summary>
    Public Function GetPlantRoom() As PlantRoom
        Dim c = Owner
        While c IsNot Nothing AndAlso Not TypeOf c Is PlantRoom
            c = c.Owner
        End While
        Return CType(c, PlantRoom)
    End Function
End Class
