' Stand-in for the host's TPD type library: CoolingCoil (system component).
Partial Public Class CoolingCoil
    Implements ICoolingCoil

    Public Property MinimumOffcoil As New ProfileData
    Public Property BypassFactor As New ProfileData

    Private ReadOnly Property ICoolingCoil_MinimumOffcoil As ProfileData Implements ICoolingCoil.MinimumOffcoil
        Get
            Return Me.MinimumOffcoil
        End Get
    End Property
End Class
