''' <summary>
''' Lists the names of computers whose result failed, one per ResultsBox entry.
''' </summary>
Public Class AccessTest

    ''' <summary>
    ''' Each call appends a new entry, so repeated names appear again.
    ''' </summary>
    Sub addFailedResult(computerName As String)
        ResultsBox.Items.Add(computerName)
    End Sub

End Class
