' Stand-in for the host's TPD type library: an air-side system (components, zones, groups, ducts).
Partial Public Class System
    Implements ISystem

    Public Property Multiplicity As Integer = 1

    Public Function AddJunction() As Junction
        Return AddChild(New Junction)
    End Function

    Public Function AddSystemZone() As SystemZone
        Return AddChild(New SystemZone)
    End Function

    Public Function AddFan() As Fan
        Return AddChild(New Fan)
    End Function

    Public Function AddDamper() As Damper
        Return AddChild(New Damper)
    End Function

    Public Function AddHeatingCoil() As HeatingCoil
        Return AddChild(New HeatingCoil)
    End Function

    Public Function AddCoolingCoil() As CoolingCoil
        Return AddChild(New CoolingCoil)
    End Function

    Public Function AddDXCoil() As DXCoil
        Return AddChild(New DXCoil)
    End Function

    Public Function AddExchanger() As Exchanger
        Return AddChild(New Exchanger)
    End Function

    Public Function AddOptimiser() As Optimiser
        Return AddChild(New Optimiser)
    End Function

    ''' <summary>Moves the components and controllers given into a new group of the system.</summary>
    Public Function AddGroup(components As Object, controllers As Object) As ComponentGroup
        Dim group = AddChild(New ComponentGroup)
        For Each list In New Object() {components, controllers}
            If list Is Nothing Then Continue For
            For Each item As TPDComponentBase In CType(list, IEnumerable)
                If item Is Nothing Then Continue For
                If item.Owner IsNot Nothing Then item.Owner.Children.Remove(item)
                group.AddChild(item)
            Next
        Next
        Return group
    End Function

    ''' <summary>The component of that GUID anywhere in the system (groups and zones included); Nothing if none.</summary>
    Public Function GetComponentByGUID(guid As String) As SystemComponent
        Dim stack As New Stack(Of TPDComponentBase)(Children)
        While stack.Count > 0
            Dim c = stack.Pop()
            If TypeOf c Is SystemComponent AndAlso String.Equals(c.GUID, guid, StringComparison.OrdinalIgnoreCase) Then Return CType(c, SystemComponent)
            For Each child In c.Children
                stack.Push(child)
            Next
        End While
        Return Nothing
    End Function

    ''' <summary>A new schedule of the energy centre for the system (named after it), operable in the hours in which
    ''' any zone the system serves is occupied.</summary>
    Public Function GenerateSchedule(flags As Integer) As PlantSchedule
        Dim ec = GetPlantRoom().GetEnergyCentre()
        Dim schedule = ec.AddSchedule(tpdScheduleType.tpdSchedOccupancy)
        schedule.Name = Name & " Schedule"
        Dim hours(8759) As Single
        For Each served In Children.OfType(Of SystemZone)().SelectMany(Function(z) z.Children.OfType(Of ZoneLoad)())
            Dim occupied As Single() = Nothing
            If served.Series.TryGetValue(ZoneLoad.OccupiedHoursSeries, occupied) Then
                For h = 0 To 8759
                    hours(h) = Math.Max(hours(h), occupied(h))
                Next
            End If
        Next
        schedule.SetResultsData(PlantSchedule.OperableHoursSeries, hours)
        Return schedule
    End Function

    Public Sub SetSystemSchedule(schedule As Object)
        SetRef("SystemSchedule", schedule)
    End Sub

    Private Function ISystem_AddController() As Controller Implements ISystem.AddController
        Return Me.AddController()
    End Function

    Private Function ISystem_AddDuct(upstream As SystemComponent, upstreamPort As Integer, downstream As SystemComponent, downstreamPort As Integer) As Duct Implements ISystem.AddDuct
        Return Me.AddDuct(upstream, upstreamPort, downstream, downstreamPort)
    End Function

    Private Function ISystem_GetComponentByGUID(guid As String) As SystemComponent Implements ISystem.GetComponentByGUID
        Return Me.GetComponentByGUID(guid)
    End Function

    Private Function ISystem_GetPlantRoom() As PlantRoom Implements ISystem.GetPlantRoom
        Return Me.GetPlantRoom()
    End Function

    Private Function ISystem_AddJunction() As Junction Implements ISystem.AddJunction
        Return Me.AddJunction()
    End Function

    Private Function ISystem_AddDamper() As Damper Implements ISystem.AddDamper
        Return Me.AddDamper()
    End Function

    Private Function ISystem_AddSystemZone() As SystemZone Implements ISystem.AddSystemZone
        Return Me.AddSystemZone()
    End Function

    Private Function ISystem_AddGroup(components As Object, controllers As Object) As ComponentGroup Implements ISystem.AddGroup
        Return Me.AddGroup(components, controllers)
    End Function

    Private Property ISystem_Multiplicity As Integer Implements ISystem.Multiplicity
        Get
            Return Me.Multiplicity
        End Get
        Set(value As Integer)
            Me.Multiplicity = value
        End Set
    End Property
End Class
