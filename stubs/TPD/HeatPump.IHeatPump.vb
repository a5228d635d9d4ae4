' Stand-in for the host's TPD type library: HeatPump (plant component).
Partial Public Class HeatPump
    Implements IHeatPump

    Public Property HeatCoolDutyRatio As Double
    Public Property CoolCapPowRatio As Double
    Public Property HeatCapPowRatio As Double
    Public Property HeatSizeFraction As Double
    Public Property DesignDeltaT As Double

    Private ReadOnly Property IHeatPump_HeatingCapacity As SizedVariable Implements IHeatPump.HeatingCapacity
        Get
            Return Me.HeatingCapacity
        End Get
    End Property

    Private ReadOnly Property IHeatPump_CoolingCapacity As SizedVariable Implements IHeatPump.CoolingCapacity
        Get
            Return Me.CoolingCapacity
        End Get
    End Property

    Private ReadOnly Property IHeatPump_HeatingPower As ProfileData Implements IHeatPump.HeatingPower
        Get
            Return Me.HeatingPower
        End Get
    End Property

    Private ReadOnly Property IHeatPump_CoolingPower As ProfileData Implements IHeatPump.CoolingPower
        Get
            Return Me.CoolingPower
        End Get
    End Property

    Private Property IHeatPump_Type As tpdHeatPumpType Implements IHeatPump.Type
        Get
            Return Me.Type
        End Get
        Set(value As tpdHeatPumpType)
            Me.Type = value
        End Set
    End Property

    Private Property IHeatPump_StandbyPower As Double Implements IHeatPump.StandbyPower
        Get
            Return Me.StandbyPower
        End Get
        Set(value As Double)
            Me.StandbyPower = value
        End Set
    End Property

    Private Property IHeatPump_HeatCoolDutyRatio As Double Implements IHeatPump.HeatCoolDutyRatio
        Get
            Return Me.HeatCoolDutyRatio
        End Get
        Set(value As Double)
            Me.HeatCoolDutyRatio = value
        End Set
    End Property

    Private Property IHeatPump_CoolCapPowRatio As Double Implements IHeatPump.CoolCapPowRatio
        Get
            Return Me.CoolCapPowRatio
        End Get
        Set(value As Double)
            Me.CoolCapPowRatio = value
        End Set
    End Property

    Private Property IHeatPump_HeatCapPowRatio As Double Implements IHeatPump.HeatCapPowRatio
        Get
            Return Me.HeatCapPowRatio
        End Get
        Set(value As Double)
            Me.HeatCapPowRatio = value
        End Set
    End Property

    Private Property IHeatPump_HeatSizeFraction As Double Implements IHeatPump.HeatSizeFraction
        Get
            Return Me.HeatSizeFraction
        End Get
        Set(value As Double)
            Me.HeatSizeFraction = value
        End Set
    End Property

    Private Property IHeatPump_DesignDeltaT As Double Implements IHeatPump.DesignDeltaT
        Get
            Return Me.DesignDeltaT
        End Get
        Set(value As Double)
            Me.DesignDeltaT = value
        End Set
    End Property
End Class
