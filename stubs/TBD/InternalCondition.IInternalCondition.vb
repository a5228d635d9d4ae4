' Stand-in for the host's TBD type library: InternalCondition as IInternalCondition (004 reaches it through the interface).
Partial Public Class InternalCondition
    Implements IInternalCondition

    Private ReadOnly Property IInternalCondition_name As String Implements IInternalCondition.name
        Get
            Return name
        End Get
    End Property

    Private Function IInternalCondition_GetInternalGain() As InternalGain Implements IInternalCondition.GetInternalGain
        Return GetInternalGain()
    End Function
End Class
