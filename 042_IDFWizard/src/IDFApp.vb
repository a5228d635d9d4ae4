Public Class IDFApp
    Private T3DModelPath As String

    Public Sub Set3DPath(s As String)
        T3DModelPath = s
    End Sub

    Public Function Get3DPath() As String
        Return T3DModelPath
    End Function

    ''' <summary>
    ''' Flag and App are set before ShowDialog so Load and Shown see them; this call blocks until
    ''' the wizard closes.
    ''' </summary>
    Public Sub RunIDFToolFrom3D()
        Dim MyDialog As New MainForm
        ' Assign a True value to a public field in MyDialog.
        MyDialog.LaunchFromTas3D = True
        MyDialog.App = Me
        ' Show MyDialog as a modal dialog.
        MyDialog.ShowDialog()
        MyDialog.Dispose()
    End Sub
    ''' <summary>
    ''' End stops the whole process at once.
    ''' </summary>
    Public Sub Close()
        End
    End Sub

    Public Function CheckAppResponding() As Boolean
        Return True
    End Function

End Class
