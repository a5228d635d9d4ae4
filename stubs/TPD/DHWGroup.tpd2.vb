' Stand-in for the host's TPD type library: a domestic hot water group (plant component); its members are the hot water
Partial Public Class DHWGroup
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
End Class
