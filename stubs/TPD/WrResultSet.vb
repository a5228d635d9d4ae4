' Stand-in for the host's TPD type library: a results set of the energy centre (its consumptions over one period).
Public Class WrResultSet
    Friend ReadOnly Consumption As New List(Of WrResultItem)

    Public Function GetVectorSize(vectorType As tpdResultVectorType) As Integer
        Return Consumption.Count
    End Function

    ''' <summary>1-based; Nothing past the last item.</summary>
    Public Function GetResultItem(vectorType As tpdResultVectorType, index As Integer) As WrResultItem
        If index < 1 OrElse index > Consumption.Count Then Return Nothing
        Return Consumption(index - 1)
    End Function
End Class
