' Stand-in for the host's TPD type library: Optimiser (system component).
Partial Public Class Optimiser
    Implements IOptimiser

    Public Property MinFreshAirType As tpdFlowRateType
    Public Property DesignFlowType As tpdFlowRateType
    Public Property Setpoint As New ProfileData
    Public Property Capacity As Double

    Private Property IOptimiser_DesignPressureDrop As Double Implements IOptimiser.DesignPressureDrop
        Get
            Return Me.DesignPressureDrop
        End Get
        Set(value As Double)
            Me.DesignPressureDrop = value
        End Set
    End Property

    Private Property IOptimiser_MinFreshAirType As tpdFlowRateType Implements IOptimiser.MinFreshAirType
        Get
            Return Me.MinFreshAirType
        End Get
        Set(value As tpdFlowRateType)
            Me.MinFreshAirType = value
        End Set
    End Property

    Private Property IOptimiser_DesignFlowType As tpdFlowRateType Implements IOptimiser.DesignFlowType
        Get
            Return Me.DesignFlowType
        End Get
        Set(value As tpdFlowRateType)
            Me.DesignFlowType = value
        End Set
    End Property
    Public Property ScheduleMode As tpdOptimiserScheduleMode
End Class
