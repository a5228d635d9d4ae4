' Stand-in for the host's TBD type library: an emitter's profile (its schedule, if any), as 043 reads it.
Partial Public Class Emitter
    <DataMember> Private profileField As New profile()

    Public Function GetProfile() As profile
        If profileField Is Nothing Then profileField = New profile()
        Return profileField
    End Function
End Class
