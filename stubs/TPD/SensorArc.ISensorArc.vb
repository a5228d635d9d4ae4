' Stand-in for the host's TPD type library: the arc from a controller to what it senses.
Partial Public Class SensorArc
    Implements ISensorArc

    Public Property SensorPort As Integer

    Private Sub ISensorArc_AddNode(x As Integer, y As Integer) Implements ISensorArc.AddNode
        Me.AddNode(x, y)
    End Sub

    Private Property ISensorArc_SensorPort As Integer Implements ISensorArc.SensorPort
        Get
            Return Me.SensorPort
        End Get
        Set(value As Integer)
            Me.SensorPort = value
        End Set
    End Property
End Class
