' Stand-in for the host's TAS3D 3D model library: the rest of Zone as 011 uses it: tags, the external flag, floor area.
Imports System.Linq

Partial Public Class Zone
    Friend ReadOnly Tags As New List(Of String)

    ''' <summary>True for a zone that stands for the outside; kept with the model.</summary>
    Public Property external As Boolean

    ''' <summary>The plan area of the zone's floor surfaces (those lying flat at its lowest level), its own and other zones' facing it.</summary>
    Public ReadOnly Property floorArea As Single
        Get
            Dim all = BoundingFaces().SelectMany(Function(f) f.Points).ToList()
            If all.Count = 0 Then Return 0
            Dim zMin = all.Min(Function(p) p(2))
            Dim a As Double = 0
            For Each f In BoundingFaces()
                If f.Points.All(Function(p) Math.Abs(p(2) - zMin) < 0.001) Then
                    Dim s As Double = 0
                    For i = 0 To f.Points.Count - 1
                        Dim p = f.Points(i), q = f.Points((i + 1) Mod f.Points.Count)
                        s += p(0) * q(1) - q(0) * p(1)
                    Next
                    a += Math.Abs(s) / 2
                End If
            Next
            Return CSng(a)
        End Get
    End Property

    ''' <summary>The faces that bound the zone: its own and those of other zones that face it.</summary>
    Friend Function BoundingFaces() As List(Of Face)
        Return Faces.Concat(building.Zones.SelectMany(Function(o) o.Faces).Where(Function(f) f.OtherZone Is Me)).ToList()
    End Function

    Public Sub AddTag(tag As String)
        Tags.Add(tag)
    End Sub

    Public Sub RemoveTag(tag As String)
        Tags.Remove(tag)
    End Sub

    Public Function GetTags() As String()
        Return Tags.ToArray()
    End Function
End Class
