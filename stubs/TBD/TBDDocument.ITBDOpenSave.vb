' Stand-in for the host's TBD type library: a building document, open and save through its interface.
Partial Public Class TBDDocument
    Private Function ITBD_open(path As String) As Boolean Implements ITBD.open
        Return open(path)
    End Function

    Private Function ITBD_save() As Boolean Implements ITBD.save
        Return save()
    End Function
End Class
