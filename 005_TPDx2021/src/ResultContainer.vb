''' <summary>
''' Holds one hourly result series of 8760 values, one per hour of a 365-day year, tagged with its
''' source object, category and fuel source. The Array constructor reads elements 1 to 8760 of a
''' 1-based array into a new 0-based Single array, with NaN becoming 0. The plain Single()
''' constructor keeps the caller's array. The prop constructor scales vals hour by hour in place,
''' which changes the caller's array. GetAnnualValue sums indices 0 to 8759.
''' </summary>
Public Class ResultContainer
    Public Property BRUKL_HVACMonitoring As Boolean
    Public Property Obj As Object
    Public Property Type As ResultCategoryType
    Public Property FuelSource As IFuelSource
    Public Property Values As Single()

    Public Function GetAnnualValue() As Single
        GetAnnualValue = 0
        For i = 0 To 8759
            GetAnnualValue += Values(i)
        Next
    End Function
    Public Sub New(ByVal obj As Object, ByVal type As ResultCategoryType, ByVal src As IFuelSource, ByVal vals As Array)
        Dim theVal As Single
        Me.Obj = obj
        Me.FuelSource = src
        Me.Type = type
        Dim tempVals(8759) As Single
        For i = 1 To 8760
            theVal = vals(i)
            If Single.IsNaN(theVal) Then theVal = 0
            tempVals(i - 1) = theVal
        Next
        Me.Values = tempVals
    End Sub
    Public Sub New(ByVal obj As Object, ByVal type As ResultCategoryType, ByVal src As IFuelSource, ByVal vals As Single())
        Me.Obj = obj
        Me.FuelSource = src
        Me.Type = type
        Me.Values = vals
    End Sub
    Public Sub New(ByVal obj As Object, ByVal type As ResultCategoryType, ByVal src As IFuelSource, ByVal vals As Single(), ByVal prop As Single())
        Me.Obj = obj
        Me.FuelSource = src
        Me.Type = type
        Dim val As Single
        For j = 0 To 8759
            val = vals(j)
            val *= prop(j)
            vals(j) = val
        Next
        Me.Values = vals
    End Sub
End Class
