' Stand-in for the host's TPD type library: a zone of a system (its zone loads and zone components).
Partial Public Class SystemZone
    Implements ISystemZone

    Public Property Flags As Integer
    Public Property DisplacementVent As Integer
    Public Property MinimumFlowFraction As Double

    Public Function AddChilledBeam() As ChilledBeam
        Return AddChild(New ChilledBeam)
    End Function

    Public Function AddDXCoilUnit() As DXCoilUnit
        Return AddChild(New DXCoilUnit)
    End Function

    Public Function AddFanCoilUnit() As FanCoilUnit
        Return AddChild(New FanCoilUnit)
    End Function

    Public Function AddRadiator() As Radiator
        Return AddChild(New Radiator)
    End Function

    Private Function ISystemZone_AddRadiator() As Radiator Implements ISystemZone.AddRadiator
        Return Me.AddRadiator()
    End Function

    Private ReadOnly Property ISystemZone_FlowRate As SizedVariable Implements ISystemZone.FlowRate
        Get
            Return Me.FlowRate
        End Get
    End Property

    Private Property ISystemZone_MinimumFlowFraction As Double Implements ISystemZone.MinimumFlowFraction
        Get
            Return Me.MinimumFlowFraction
        End Get
        Set(value As Double)
            Me.MinimumFlowFraction = value
        End Set
    End Property
End Class
