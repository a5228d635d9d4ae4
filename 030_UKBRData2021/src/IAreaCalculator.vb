''' <summary>
''' A get-only contract for area totals, storey count and per-activity areas. Consumers can read
''' these values through it but cannot set any of them.
''' </summary>
Public Interface IAreaCalculator
    ReadOnly Property ActivityAreaArray() As Double()

    ReadOnly Property ShellAndCoreFloorArea() As Double

    ReadOnly Property SideLitNoLitArea() As Double

    ReadOnly Property TopLitArea() As Double

    ReadOnly Property TotalFloorArea() As Double

    ReadOnly Property FoundationArea() As Double

    ''' <summary>
    ''' Tells whether FoundationArea was calculated or entered as a value.
    ''' </summary>
    ReadOnly Property FoundationAreaCalculationMethod() As FoundationAreaMethod

    ReadOnly Property NumberOfStoreys() As Integer

    ReadOnly Property ConditionedArea() As Double

    ReadOnly Property RoofArea() As Double

End Interface
