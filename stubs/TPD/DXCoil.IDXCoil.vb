' Stand-in for the host's TPD type library: DXCoil (system component).
Partial Public Class DXCoil
    Implements IDXCoil

    Public Property MinimumOffcoil As New ProfileData
    Public Property HeatingSetpoint As New ProfileData
    Public Property CoolingSetpoint As New ProfileData
    Public Property MaximumOffcoil As New ProfileData

    Private ReadOnly Property IDXCoil_MinimumOffcoil As ProfileData Implements IDXCoil.MinimumOffcoil
        Get
            Return Me.MinimumOffcoil
        End Get
    End Property
End Class
