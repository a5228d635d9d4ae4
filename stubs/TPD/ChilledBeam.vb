' Stand-in for the host's TPD type library: ChilledBeam (zone component).
Public Class ChilledBeam
    Inherits TPDComponentBase
    Implements ZoneComponent

    Public Property HeatingDuty As New SizedVariable
    Public Property CoolingDuty As New SizedVariable
    Public Property ZonePosition As tpdZoneComponentPosition
    Public Property Flags As Integer
    Public Property ManufacturerName As String = ""
    Public Property ProductName As String = ""
    Public Property ManufacturerLogo As Integer

    Public Function GetZone() As SystemZone
        Return TryCast(Owner, SystemZone)
    End Function

    Public Function GetHeatingGroup() As HeatingGroup
        Return Links.OfType(Of HeatingGroup)().FirstOrDefault()
    End Function

    Public Function GetCoolingGroup() As CoolingGroup
        Return Links.OfType(Of CoolingGroup)().FirstOrDefault()
    End Function

    ' ---- stand-in's own API ----
    ''' <summary>Joins the beam to the heating or cooling group that serves it.</summary>
    Public Sub SetGroup(group As PlantComponent)
        Links.Add(CType(group, TPDComponentBase))
    End Sub
End Class
