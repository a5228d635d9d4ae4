''' <summary>
''' Builds zero-filled Double arrays sized to a result time step and adds one array into another
''' element by element. SetupNewResultsArray picks an upper bound for each step and passes it to
''' CreateArrayOfZeros. Because Visual Basic array bounds are inclusive, each array has one more
''' element than its bound: 8760 hourly, 365 daily, 53 weekly, 12 monthly and 1 annual.
''' </summary>
Public Module ArrayHelpers

    Public Function CreateArrayOfZeros(upperBound As Object) As Double()

        ' A negative bound is rejected before the array is dimensioned. A bound of 0 still gives a
        ' one-element array.
        If upperBound < 0 Then Throw New ArgumentException("upperBound cannot be a negative number")

        Dim zeros(CInt(upperBound)) As Double
        For i As Integer = 0 To CInt(upperBound)
            zeros(i) = 0
        Next
        Return zeros
    End Function

    Public Sub AddSecondArrayValsToFirst(ByRef baseArray() As Double, arrayAdd() As Single)
        If baseArray Is Nothing Or arrayAdd Is Nothing Then Throw New ArgumentNullException()
        ' The loop stops at the shorter length, so extra elements in either array are left out.
        ' For example, lengths 12 and 8 add only indices 0 to 7.
        For i As Integer = 0 To Math.Min(baseArray.Length, arrayAdd.Length) - 1
            baseArray(i) += arrayAdd(i)
        Next
    End Sub

    Public Sub AddSecondArrayValsToFirst(ByRef baseArray() As Double, arrayAdd() As Double)
        If baseArray Is Nothing Or arrayAdd Is Nothing Then Throw New ArgumentNullException()
        For i As Integer = 0 To Math.Min(baseArray.Length, arrayAdd.Length) - 1
            baseArray(i) += arrayAdd(i)
        Next
    End Sub

    ''' <summary>
    ''' Sets up an empty results array with the correct number of elements based on the specified time step.
    ''' </summary>
    Public Function SetupNewResultsArray(timeStep As ResultTimeStepType) As Double()
        Dim results() As Double = Nothing
        Select Case timeStep
            Case ResultTimeStepType.Hourly : results = CreateArrayOfZeros(8759)
            Case ResultTimeStepType.Daily : results = CreateArrayOfZeros(364)
            Case ResultTimeStepType.Weekly : results = CreateArrayOfZeros(52)
            Case ResultTimeStepType.Monthly : results = CreateArrayOfZeros(11)
            Case ResultTimeStepType.Annual : results = CreateArrayOfZeros(0)
        End Select
        ' A timeStep value not matched by any case leaves results as Nothing.
        Return results
    End Function
End Module
