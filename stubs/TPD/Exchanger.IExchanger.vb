' Stand-in for the host's TPD type library: Exchanger (system component).
Partial Public Class Exchanger
    Implements IExchanger

    Public Property Flags As Integer
    Public Property Setpoint As New ProfileData
    Public Property SetpointMethod As tpdSetpointMethod

    Private Property IExchanger_Flags As Integer Implements IExchanger.Flags
        Get
            Return Me.Flags
        End Get
        Set(value As Integer)
            Me.Flags = value
        End Set
    End Property
End Class
