' Stand-in for the host's TBD type library: InternalGain as IInternalGain (004 reaches it through the interface).
Partial Public Class InternalGain
    Implements IInternalGain

    Private ReadOnly Property IInternalGain_activityID As Integer Implements IInternalGain.activityID
        Get
            Return activityID
        End Get
    End Property

    Private Function IInternalGain_GetProfile(kind As Integer) As profile Implements IInternalGain.GetProfile
        Return GetProfile(kind)
    End Function
End Class
