' Stand-in for the host's TPD type library: radiator (zone component).
Partial Public Class Radiator
    Implements IRadiator

    Private ReadOnly Property IRadiator_Duty As SizedVariable Implements IRadiator.Duty
        Get
            Return Me.Duty
        End Get
    End Property
End Class
