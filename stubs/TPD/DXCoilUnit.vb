' Stand-in for the host's TPD type library: DX coil unit (zone component on a refrigerant group).
Public Class DXCoilUnit
    Inherits TPDComponentBase
    Implements ZoneComponent

    Public Property HeatingDuty As New SizedVariable
    Public Property CoolingDuty As New SizedVariable
    Public Property DesignFlowRate As New SizedVariable
    Public Property BypassFactor As New ProfileData
    Public Property OverallEfficiency As New ProfileData
    Public Property PartLoad As New ProfileData
    Public Property Pressure As Double
    Public Property HeatGainFactor As Double
    Public Property DesignFlowType As tpdFlowRateType
    Public Property ControlMethod As Integer
    Public Property ManufacturerName As String = ""
    Public Property ProductName As String = ""
    Public Property ManufacturerLogo As Integer

    ''' <summary>The system zone the unit sits in.</summary>
    Public Function GetZone() As SystemZone
        Return TryCast(Owner, SystemZone)
    End Function
End Class
