' Stand-in for the host's TPD type library: the arc from a controller to what it drives (a component or a chained controller).
Partial Public Class ControlArc
    Implements IControlArc

    Public Property ControlPort As Integer

    Private Sub IControlArc_AddNode(x As Integer, y As Integer) Implements IControlArc.AddNode
        Me.AddNode(x, y)
    End Sub

    Private Property IControlArc_ControlPort As Integer Implements IControlArc.ControlPort
        Get
            Return Me.ControlPort
        End Get
        Set(value As Integer)
            Me.ControlPort = value
        End Set
    End Property
End Class
