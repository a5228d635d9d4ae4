' Stand-in for the host's TPD type library: what ducts, pipes and arcs share (the bends of their line on the schematic).
Partial Public MustInherit Class TPDConnectionBase
    Friend ReadOnly Nodes As New List(Of Drawing.Point)

    Public Sub AddNode(x As Integer, y As Integer)
        Nodes.Add(New Drawing.Point(x, y))
    End Sub

    ''' <summary>The bends as the stand-in saves them ("x,y" separated by ";"; Nothing when none); set to restore them.</summary>
    Public Property NodesText As String
        Get
            If Nodes.Count = 0 Then Return Nothing
            Return String.Join(";", Nodes.Select(Function(p) p.X & "," & p.Y))
        End Get
        Set(value As String)
            Nodes.Clear()
            For Each pair In If(value, "").Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim xy = pair.Split(","c)
                Nodes.Add(New Drawing.Point(CInt(xy(0)), CInt(xy(1))))
            Next
        End Set
    End Property
End Class
