''' <summary>
''' Declares one parameterless check that returns its outcome as a DependencyCheckResult.
''' </summary>
Public Interface DependencyTest
    Function RunTest() As DependencyCheckResult


End Interface
