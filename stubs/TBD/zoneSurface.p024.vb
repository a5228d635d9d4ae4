' Stand-in for the host's TBD type library: a zone surface's number in its zone (for 024).
Partial Public Class zoneSurface
    ''' <summary>The surface's place in its zone, counted from 1 in the order of GetSurface; 0 outside a zone.</summary>
    Public ReadOnly Property number As Integer
        Get
            If zone Is Nothing Then Return 0
            Dim i As Integer = 0
            Do While zone.GetSurface(i) IsNot Nothing
                If zone.GetSurface(i) Is Me Then Return i + 1
                i += 1
            Loop
            Return 0
        End Get
    End Property
End Class
