' Stand-in for the host's TPD type library: an air-side system (components, ducts, zones).
Partial Public Class System
    ''' <summary>Adds a new controller to the system.</summary>
    Public Function AddController() As Controller
        Return AddChild(New Controller)
    End Function
End Class
