' Stand-in for the host's TPD type library: a domestic hot water group (plant component); its members are the hot water
Partial Public Class DHWGroup
    Implements IDHWGroup

    Public Property DistributionHeatLossProfile As New ProfileData
    Public Property DistributionEfficiency As New ProfileData
    Public Property Capacity As Double
    Public Property DesignDeltaT As Double
    Public Property DesignPressureDrop As Double
    Public Property MinimumReturnTemp As Double
    Public Property LoadDistribution As tpdLoadDistribution
    Public Property UseDistributionHeatLossProfile As Integer

    ''' <summary>A new schedule of the energy centre for the group's occupancy (named after it).</summary>
    Public Function GenerateScheduleOccupancy(flags As Integer) As PlantSchedule
        Dim schedule = GetPlantRoom().GetEnergyCentre().AddSchedule(tpdScheduleType.tpdSchedOccupancy)
        schedule.Name = Name & " Occupancy"
        Return schedule
    End Function

    Private Property IDHWGroup_LoadDistribution As tpdLoadDistribution Implements IDHWGroup.LoadDistribution
        Get
            Return Me.LoadDistribution
        End Get
        Set(value As tpdLoadDistribution)
            Me.LoadDistribution = value
        End Set
    End Property

    Private Property IDHWGroup_MinimumReturnTemp As Double Implements IDHWGroup.MinimumReturnTemp
        Get
            Return Me.MinimumReturnTemp
        End Get
        Set(value As Double)
            Me.MinimumReturnTemp = value
        End Set
    End Property
End Class
