' Stand-in for the host's TBD type library: Emitter as IEmitter (004 reaches it through the interface).
Partial Public Class Emitter
    Implements IEmitter

    <DataMember> Private profileField As profile

    ''' <summary>The emitter's profile (created on first use).</summary>
    Public Function GetProfile() As profile
        If profileField Is Nothing Then profileField = New profile()
        Return profileField
    End Function

    Private Function IEmitter_GetProfile() As profile Implements IEmitter.GetProfile
        Return GetProfile()
    End Function
End Class
