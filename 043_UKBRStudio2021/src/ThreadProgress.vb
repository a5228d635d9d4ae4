''' <summary>
''' The codes ImportTBDThread reports below zero (004's -1 to -5): each adds a report tree node with
''' its own icon; zero and above drive the progress bar.
''' </summary>
Public Class ThreadProgress
    Public Enum ImportTBDProgress
        LoadSourceFileWarning = -1
        LoadSourceFileError = -2
        SystemsWarning = -3
        TBDLoaded = -4
        GenericError = -5
    End Enum
End Class
