' Stand-in for the host's TBD type library: SurfaceOutputSpec as ISurfaceOutputSpec (004 reaches it through the interface).
Partial Public Class SurfaceOutputSpec
    Implements ISurfaceOutputSpec

    Private ReadOnly Property ISurfaceOutputSpec_name As String Implements ISurfaceOutputSpec.name
        Get
            Return name
        End Get
    End Property

    Private ReadOnly Property ISurfaceOutputSpec_solarGain As Integer Implements ISurfaceOutputSpec.solarGain
        Get
            Return solarGain
        End Get
    End Property

    Private ReadOnly Property ISurfaceOutputSpec_dryBulbTemp As Integer Implements ISurfaceOutputSpec.dryBulbTemp
        Get
            Return dryBulbTemp
        End Get
    End Property

    Private Function ISurfaceOutputSpec_GetSurface(index As Integer) As zoneSurface Implements ISurfaceOutputSpec.GetSurface
        Return GetSurface(index)
    End Function
End Class
