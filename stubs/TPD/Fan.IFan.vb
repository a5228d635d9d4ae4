' Stand-in for the host's TPD type library: Fan (system component).
Partial Public Class Fan
    Implements IFan

    Public Property MinimumFlowType As tpdFlowRateType
    Public Property MinimumFlowFraction As Double

    Private Property IFan_DesignFlowType As tpdFlowRateType Implements IFan.DesignFlowType
        Get
            Return Me.DesignFlowType
        End Get
        Set(value As tpdFlowRateType)
            Me.DesignFlowType = value
        End Set
    End Property

    Private Property IFan_MinimumFlowType As tpdFlowRateType Implements IFan.MinimumFlowType
        Get
            Return Me.MinimumFlowType
        End Get
        Set(value As tpdFlowRateType)
            Me.MinimumFlowType = value
        End Set
    End Property

    Private ReadOnly Property IFan_DesignFlowRate As SizedVariable Implements IFan.DesignFlowRate
        Get
            Return Me.DesignFlowRate
        End Get
    End Property

    Private ReadOnly Property IFan_MinimumFlowRate As SizedVariable Implements IFan.MinimumFlowRate
        Get
            Return Me.MinimumFlowRate
        End Get
    End Property
End Class
