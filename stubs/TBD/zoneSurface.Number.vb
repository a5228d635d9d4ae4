' Stand-in for the host's TBD type library: a zone surface's number (for 024 and 025).
Partial Public Class zoneSurface
    <DataMember> Private numberField As Integer

    ''' <summary>The number given to the surface; without one, its place in its zone counted from 1 in the order of
    ''' GetSurface (0 outside a zone).</summary>
    Public Property number As Integer
        Get
            If numberField > 0 OrElse zone Is Nothing Then Return numberField
            Dim i As Integer = 0
            Do While zone.GetSurface(i) IsNot Nothing
                If zone.GetSurface(i) Is Me Then Return i + 1
                i += 1
            Loop
            Return 0
        End Get
        Set(value As Integer)
            numberField = value
        End Set
    End Property
End Class
