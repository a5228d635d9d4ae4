' Stand-in for the host's TPD type library: ground source (borehole field) plant component with its g-function curve.
Public Class GroundSource
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property NumBoreholes As Integer
    Public Property GfunctionReferenceRatio As Double
    Public Property Gfunction As New ProfileDataModifierTable
End Class
