' Stand-in for the host's TPD type library: a controller of a system or plant room (its settings, the arcs to what it senses and drives, the day types it runs on).
Partial Public Class Controller
    Implements IController

    ' A plant controller's sensor arcs are plant sensor arcs.
    Private Function NewSensorArc() As SensorArc
        Return If(TypeOf Me Is PlantController, New PlantSensorArc, New SensorArc)
    End Function

    Private Sub IController_AddDayType(dayType As Object) Implements IController.AddDayType
        Me.AddDayType(dayType)
    End Sub

    Private Sub IController_SetPosition(x As Integer, y As Integer) Implements IController.SetPosition
        Me.SetPosition(x, y)
    End Sub

    Private Property IController_SensorArc1 As SensorArc Implements IController.SensorArc1
        Get
            Return Me.SensorArc1
        End Get
        Set(value As SensorArc)
            Me.SensorArc1 = value
        End Set
    End Property

    Private Property IController_SensorArc2 As SensorArc Implements IController.SensorArc2
        Get
            Return Me.SensorArc2
        End Get
        Set(value As SensorArc)
            Me.SensorArc2 = value
        End Set
    End Property

    Private Function IController_AddChainArc(controller As Object) As ControlArc Implements IController.AddChainArc
        Return Me.AddChainArc(controller)
    End Function

    Private Function IController_AddControlArc(component As Object) As ControlArc Implements IController.AddControlArc
        Return Me.AddControlArc(component)
    End Function

    Private Function IController_AddSensorArc(connection As Object) As SensorArc Implements IController.AddSensorArc
        Return Me.AddSensorArc(connection)
    End Function

    Private Function IController_AddSensorArcToComponent(component As Object, port As Integer) As SensorArc Implements IController.AddSensorArcToComponent
        Return Me.AddSensorArcToComponent(component, port)
    End Function

    Private Property IController_ControlType As tpdControlType Implements IController.ControlType
        Get
            Return Me.ControlType
        End Get
        Set(value As tpdControlType)
            Me.ControlType = value
        End Set
    End Property

    Private Property IController_SensorType As tpdSensorType Implements IController.SensorType
        Get
            Return Me.SensorType
        End Get
        Set(value As tpdSensorType)
            Me.SensorType = value
        End Set
    End Property

    Private Property IController_Setpoint As Double Implements IController.Setpoint
        Get
            Return Me.Setpoint
        End Get
        Set(value As Double)
            Me.Setpoint = value
        End Set
    End Property

    Private Property IController_Band As Double Implements IController.Band
        Get
            Return Me.Band
        End Get
        Set(value As Double)
            Me.Band = value
        End Set
    End Property

    Private Property IController_Gradient As Double Implements IController.Gradient
        Get
            Return Me.Gradient
        End Get
        Set(value As Double)
            Me.Gradient = value
        End Set
    End Property

    Private Property IController_Min As Double Implements IController.Min
        Get
            Return Me.Min
        End Get
        Set(value As Double)
            Me.Min = value
        End Set
    End Property

    Private Property IController_Max As Double Implements IController.Max
        Get
            Return Me.Max
        End Get
        Set(value As Double)
            Me.Max = value
        End Set
    End Property
End Class
