''' <summary>
''' Creates the host's 3D model document for the peers' own calculations.
''' </summary>
Public Class AutomationHelper

    ''' <summary>
    ''' A new, empty T3D document, tried up to retries times with delayMs between tries; Nothing
    ''' when none could be made.
    ''' </summary>
    Public Shared Function CreateInstanceT3D(ByVal retries As Integer, ByVal delayMs As Integer) As TAS3D.T3DDocument
        For attempt As Integer = 1 To Math.Max(retries, 1)
            Try
                Return New TAS3D.T3DDocument()
            Catch ex As Exception
                Threading.Thread.Sleep(delayMs)
            End Try
        Next
        Return Nothing
    End Function
End Class
