' Keeps the list of dwellings, indexed by position, with a count kept apart from the array; a
' bridge reaches its dwelling through this store using its ParentDwellingIndex.
Option Strict On

Public Class clsSGData

    Private myDwellings() As clsSGDwelling
    Private myNumDwellings As Integer = 0

    Default Public Property Dwelling(Index As Integer) As clsSGDwelling
        Get
            Return myDwellings(Index)
        End Get
        Set(value As clsSGDwelling)
            ' Resizing to exactly Index+1 means setting index 1 when three dwellings are stored
            ' trims the array to two and NumDwellings to 2.
            ReDim Preserve myDwellings(Index)
            myDwellings(Index) = value
            myNumDwellings = Index + 1
        End Set
    End Property

    Public Function NumDwellings() As Integer
        Return myNumDwellings
    End Function

    Public Sub AddDwellingLast(value As clsSGDwelling)
        ReDim Preserve myDwellings(myNumDwellings)
        myDwellings(myNumDwellings) = value
        myNumDwellings += 1
    End Sub

    Public Sub ReOrderBridges()
        'Sorts bridges on type and then length
        For Each dwell As clsSGDwelling In myDwellings
            dwell.ReOrderBridges()
        Next
    End Sub

End Class
