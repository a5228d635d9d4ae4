' Stand-in for the host's TPD type library: the energy centre (plant rooms and the results sets used).
Partial Public Class EnergyCentre
    Implements IEnergyCentre

    Public Function GetCalendar() As PlantCalendar
        Dim calendar = Children.OfType(Of PlantCalendar)().FirstOrDefault()
        If calendar Is Nothing Then calendar = AddChild(New PlantCalendar With {.Name = "Calendar"})
        Return calendar
    End Function

    ''' <summary>The design condition that sizes nothing (made once, kept apart from the listed ones).</summary>
    Public Function GetNullDesignCondition() As DesignConditionLoad
        Dim condition = Children.OfType(Of DesignConditionLoad)().FirstOrDefault(Function(d) d.IsNullCondition)
        If condition Is Nothing Then condition = AddChild(New DesignConditionLoad With {.Name = "Null", .IsNullCondition = True})
        Return condition
    End Function

    Public Function AddDesignCondition() As DesignConditionLoad
        Return AddChild(New DesignConditionLoad)
    End Function

    Public Function GetDesignConditionCount() As Integer
        Return Children.OfType(Of DesignConditionLoad)().Count(Function(d) Not d.IsNullCondition)
    End Function

    Public Function GetDesignCondition(index As Integer) As DesignConditionLoad
        Return Children.OfType(Of DesignConditionLoad)().Where(Function(d) Not d.IsNullCondition).ElementAtOrDefault(index - 1)
    End Function

    Public Function AddSchedule(type As tpdScheduleType) As PlantSchedule
        Return AddChild(New PlantSchedule With {.Type = type})
    End Function

    ''' <summary>The schedule of that name; Nothing if none.</summary>
    Public Function GetSchedule(name As String) As PlantSchedule
        Return Children.OfType(Of PlantSchedule)().FirstOrDefault(Function(s) s.Name = name)
    End Function

    Public Function AddFuelSource() As FuelSource
        Return AddChild(New FuelSource)
    End Function

    ''' <summary>A new fuel source holding the given one's settings.</summary>
    Public Function AddFuelSourceFromLib(source As Object) As FuelSource
        Dim copy = AddFuelSource()
        Dim given = TryCast(source, FuelSource)
        If given Is Nothing Then Return copy
        For Each p In GetType(FuelSource).GetProperties().Where(Function(x) x.CanRead AndAlso x.CanWrite AndAlso x.GetIndexParameters().Length = 0 AndAlso x.Name <> "GUID")
            p.SetValue(copy, p.GetValue(given, Nothing), Nothing)
        Next
        Return copy
    End Function

    Public Function GetFuelSourceCount() As Integer
        Return Children.OfType(Of FuelSource)().Count()
    End Function

    Public Function GetFuelSource(index As Integer) As FuelSource
        Return Children.OfType(Of FuelSource)().ElementAtOrDefault(index - 1)
    End Function

    Private Function IEnergyCentre_GetCalendar() As PlantCalendar Implements IEnergyCentre.GetCalendar
        Return Me.GetCalendar()
    End Function

    Private Function IEnergyCentre_GetPlantRoom(index As Integer) As PlantRoom Implements IEnergyCentre.GetPlantRoom
        Return Me.GetPlantRoom(index)
    End Function

    Private ReadOnly Property IEnergyCentre_DataStore As DataStore Implements IEnergyCentre.DataStore
        Get
            Return Me.DataStore
        End Get
    End Property

    Private Function IEnergyCentre_GetNullDesignCondition() As DesignConditionLoad Implements IEnergyCentre.GetNullDesignCondition
        Return Me.GetNullDesignCondition()
    End Function
End Class
