' Stand-in for the host's TPD type library: a controller of a system or plant room (its settings, the arcs to what it senses and drives, the day types it runs on).
Public Class Controller
    Inherits TPDComponentBase

    Public Property ControlType As tpdControlType
    Public Property SensorType As tpdSensorType
    Public Property SensorPresetType As tpdSensorPresetType
    Public Property Setpoint As Double
    Public Property Band As Double
    Public Property Gradient As Double
    Public Property Min As Double
    Public Property Max As Double = 1
    Public Property X As Integer
    Public Property Y As Integer
    Public Property SensorArc1 As SensorArc
    Public Property SensorArc2 As SensorArc

    Public Sub SetPosition(x As Integer, y As Integer)
        Me.X = x
        Me.Y = y
    End Sub

    ''' <summary>The controller runs on that day type too.</summary>
    Public Sub AddDayType(dayType As Object)
        If Not Links.Contains(CType(dayType, TPDComponentBase)) Then Links.Add(CType(dayType, TPDComponentBase))
    End Sub

    ''' <summary>An arc from this controller to the component it drives.</summary>
    Public Function AddControlArc(component As Object) As ControlArc
        Return AddArc(New ControlArc, component, 1)
    End Function

    ''' <summary>An arc from this controller to the controller it chains into.</summary>
    Public Function AddChainArc(controller As Object) As ControlArc
        Return AddArc(New ControlArc, controller, 1)
    End Function

    ''' <summary>An arc from this controller to the duct or pipe it senses.</summary>
    Public Function AddSensorArc(connection As Object) As SensorArc
        Return AddArc(NewSensorArc(), connection, 1)
    End Function

    ''' <summary>An arc from this controller to a port of the component it senses.</summary>
    Public Function AddSensorArcToComponent(component As Object, port As Integer) As SensorArc
        Return AddArc(NewSensorArc(), component, port)
    End Function

    Private Function AddArc(Of T As TPDConnectionBase)(arc As T, target As Object, port As Integer) As T
        arc.Upstream = Me
        arc.Downstream = CType(target, TPDComponentBase)
        arc.DownstreamPort = port
        Dim holder As TPDComponentBase = If(Owner, Me)
        arc.Owner = holder
        holder.Connections.Add(arc)
        Return arc
    End Function
End Class
