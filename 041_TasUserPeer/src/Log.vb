''' <summary>
''' Keeps log messages in a list that is created on the first entry. Until then, containsStr returns
''' False and Save writes nothing.
''' </summary>
Public Module Log
    Private _msgs As List(Of String)
    Public Sub addEntry(ByVal msg As String)
        If _msgs Is Nothing Then
            _msgs = New List(Of String)
        End If
        _msgs.Add(msg)
    End Sub

    Public Function containsStr(ByVal str As String)
        If _msgs Is Nothing Then
            Return False
        Else
            Return _msgs.Contains(str)
        End If
    End Function

    Public Sub Save(ByVal path As String)
        If _msgs Is Nothing Then
            Return
        End If
        ' Writes one message per line, in the order they were added.
        System.IO.File.WriteAllLines(path, _msgs)
    End Sub
End Module
