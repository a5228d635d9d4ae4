' Stand-in for the host's TPD type library: an air duct between two system components.
Partial Public Class Duct
    Implements IDuct

    Private Sub IDuct_AddNode(x As Integer, y As Integer) Implements IDuct.AddNode
        Me.AddNode(x, y)
    End Sub
End Class
