''' <summary>
''' The outcome of one DependencyTest: whether it passed, and what is wrong when it did not.
''' </summary>
Public Class DependencyCheckResult
    Public pass As Boolean = False
    Public ProblemDescription As String = ""
End Class
