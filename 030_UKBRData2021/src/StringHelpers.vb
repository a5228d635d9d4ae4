''' <summary>
''' Converts a Boolean to the upper-case text YES or NO.
''' </summary>
Public Class StringHelpers

    Public Shared Function BoolToYESNOString(bool As Boolean) As String
        If bool = True Then
            Return "YES"
        Else
            Return "NO"
        End If
    End Function

End Class
