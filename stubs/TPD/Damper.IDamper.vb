' Stand-in for the host's TPD type library: Damper (system component).
Partial Public Class Damper
    Implements IDamper

    Public Property Capacity As Double
    Public Property DesignFlowType As tpdFlowRateType
    Public Property MinimumFlowType As tpdFlowRateType
    Public Property DesignFlowRate As New SizedVariable
    Public Property MinimumFlowRate As New SizedVariable

    Private Property IDamper_DesignPressureDrop As Double Implements IDamper.DesignPressureDrop
        Get
            Return Me.DesignPressureDrop
        End Get
        Set(value As Double)
            Me.DesignPressureDrop = value
        End Set
    End Property

    Private Property IDamper_Capacity As Double Implements IDamper.Capacity
        Get
            Return Me.Capacity
        End Get
        Set(value As Double)
            Me.Capacity = value
        End Set
    End Property

    Private Property IDamper_DesignFlowType As tpdFlowRateType Implements IDamper.DesignFlowType
        Get
            Return Me.DesignFlowType
        End Get
        Set(value As tpdFlowRateType)
            Me.DesignFlowType = value
        End Set
    End Property

    Private Property IDamper_MinimumFlowType As tpdFlowRateType Implements IDamper.MinimumFlowType
        Get
            Return Me.MinimumFlowType
        End Get
        Set(value As tpdFlowRateType)
            Me.MinimumFlowType = value
        End Set
    End Property

    Private ReadOnly Property IDamper_DesignFlowRate As SizedVariable Implements IDamper.DesignFlowRate
        Get
            Return Me.DesignFlowRate
        End Get
    End Property

    Private ReadOnly Property IDamper_MinimumFlowRate As SizedVariable Implements IDamper.MinimumFlowRate
        Get
            Return Me.MinimumFlowRate
        End Get
    End Property
End Class
