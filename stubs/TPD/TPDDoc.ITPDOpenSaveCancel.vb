' Stand-in for the host's TPD type library: a systems document (create, open, save, close), kept as plain XML.
Partial Public Class TPDDoc
    Private Function ITPD_Open(path As String) As Boolean Implements ITPD.Open
        Return Open(path)
    End Function

    Private Function ITPD_Save() As Boolean Implements ITPD.Save
        Return Save()
    End Function

    ''' <summary>The stand-in's simulate finishes before it returns, so there is nothing left to cancel.</summary>
    Public Sub SetCancelSimulation() Implements ITPD.SetCancelSimulation
    End Sub
End Class
