' Orders numeric strings for sorting, treating a lone "-" as zero, and flips the sign of the
' result when the comparer is built with a descending order.
Imports System.Collections

Public Class DecimalComparer
    Implements IComparer(Of String)

    Private order As SortOrder = SortOrder.Ascending

    Sub New()
    End Sub

    Sub New(ByVal order As SortOrder)
        Me.order = order
    End Sub

    Public Function Compare(x As String, y As String) As Integer _
        Implements IComparer(Of String).Compare

        Dim dX As Double = 0
        Dim dY As Double = 0

        ' A lone "-" counts as 0; any other string goes to Double.Parse, which throws if it is not
        ' a number.
        If x <> "-" Then dX = Double.Parse(x)
        If y <> "-" Then dY = Double.Parse(y)

        Select Case True
            Case dX > dY
                Compare = 1
            Case dX = dY
                Compare = 0
            Case dX < dY
                Compare = -1
        End Select

        If order = SortOrder.Descending Then
            'reverse the result
            Compare = Compare * -1
        End If
    End Function
End Class
