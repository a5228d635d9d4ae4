' Stand-in for the host's TBD type library: zoneSurface as IZoneSurface (004 reaches it through the interface).
Partial Public Class zoneSurface
    Implements IZoneSurface

    Private ReadOnly Property IZoneSurface_zone As zone Implements IZoneSurface.zone
        Get
            Return zone
        End Get
    End Property

    Private ReadOnly Property IZoneSurface_number As Integer Implements IZoneSurface.number
        Get
            Return number
        End Get
    End Property

    Private ReadOnly Property IZoneSurface_area As Single Implements IZoneSurface.area
        Get
            Return area
        End Get
    End Property

    Private ReadOnly Property IZoneSurface_buildingElement As buildingElement Implements IZoneSurface.buildingElement
        Get
            Return buildingElement
        End Get
    End Property
End Class
