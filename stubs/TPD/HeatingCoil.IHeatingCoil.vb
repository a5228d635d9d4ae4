' Stand-in for the host's TPD type library: HeatingCoil (system component).
Partial Public Class HeatingCoil
    Implements IHeatingCoil

    Public Property MaximumOffcoil As New ProfileData
    Public Property Setpoint As New ProfileData

    Private ReadOnly Property IHeatingCoil_MaximumOffcoil As ProfileData Implements IHeatingCoil.MaximumOffcoil
        Get
            Return Me.MaximumOffcoil
        End Get
    End Property
End Class
