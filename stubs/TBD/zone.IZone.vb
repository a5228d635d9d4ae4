' Stand-in for the host's TBD type library: the IZone members 004 calls.
Partial Public Class zone

    Private ReadOnly Property IZone_output As Integer Implements IZone.output
        Get
            Return output
        End Get
    End Property

    Private Function IZone_GetIC(index As Integer) As InternalCondition Implements IZone.GetIC
        Return GetIC(index)
    End Function

    Private ReadOnly Property IZone_fixedConvectionCoefficient As Single Implements IZone.fixedConvectionCoefficient
        Get
            Return fixedConvectionCoefficient
        End Get
    End Property

    Private ReadOnly Property IZone_facadeLength As Single Implements IZone.facadeLength
        Get
            Return facadeLength
        End Get
    End Property

    Private Function IZone_GetUpperLimitForDeltaT() As Single Implements IZone.GetUpperLimitForDeltaT
        Return GetUpperLimitForDeltaT()
    End Function

    Private Function IZone_GetLowerLimitForDeltaT() As Single Implements IZone.GetLowerLimitForDeltaT
        Return GetLowerLimitForDeltaT()
    End Function

    Private Function IZone_GetZoneGroup(index As Integer) As ZoneGroup Implements IZone.GetZoneGroup
        Return GetZoneGroup(index)
    End Function
End Class
