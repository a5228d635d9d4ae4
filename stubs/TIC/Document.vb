' Stand-in for the host's TIC type library (internal conditions database): a database document, read from its file (plain XML: the list of internal conditions).
Public Class Document
    Private conditionsField As List(Of TBD.InternalCondition)

    Public Function openReadOnly(path As String) As Boolean
        If String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then Return False
        Try
            Dim ser As New DataContractSerializer(GetType(List(Of TBD.InternalCondition)))
            Using fs As IO.FileStream = IO.File.OpenRead(path)
                conditionsField = CType(ser.ReadObject(fs), List(Of TBD.InternalCondition))
            End Using
        Catch
            Return False
        End Try
        Return True
    End Function

    ''' <summary>The condition of that name; Nothing when the database holds none.</summary>
    Public Function GetInternalCondition(name As String) As InternalCondition
        If conditionsField Is Nothing Then Return Nothing
        Dim ic As TBD.InternalCondition = conditionsField.FirstOrDefault(Function(c) c.name = name)
        If ic Is Nothing Then Return Nothing
        Return New InternalCondition(ic)
    End Function

    ''' <summary>Hands a condition over for a building document to take (TBD Building.AddInternalConditionFromGlobal).</summary>
    Public Function ToGlobalMem(ic As InternalCondition) As Object
        Return ic.Condition
    End Function

    Public Sub close()
        conditionsField = Nothing
    End Sub
End Class
