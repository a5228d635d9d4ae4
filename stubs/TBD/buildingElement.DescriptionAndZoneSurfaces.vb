' Stand-in for the host's TBD type library: the rest of buildingElement as 025 uses it (description, the zone surfaces that use it).
Partial Public Class buildingElement
    <DataMember> Public Property description As String = ""
    ' kept by zoneSurface.buildingElement, so it is rebuilt as a document loads
    Private surfacesUsing As List(Of zoneSurface)

    Friend Sub Track(s As zoneSurface, add As Boolean)
        If surfacesUsing Is Nothing Then surfacesUsing = New List(Of zoneSurface)
        If add Then surfacesUsing.Add(s) Else surfacesUsing.Remove(s)
    End Sub

    ''' <summary>The zone surfaces using this element, 1-based; Nothing past the last one.</summary>
    Public ReadOnly Property zoneSurfaces(index As Integer) As zoneSurface
        Get
            If surfacesUsing Is Nothing OrElse index < 1 OrElse index > surfacesUsing.Count Then Return Nothing
            Return surfacesUsing(index - 1)
        End Get
    End Property
End Class
