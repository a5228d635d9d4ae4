' Stand-in for the host's TPD type library: Fan (system component).
Public Class Fan
    Inherits TPDComponentBase
    Implements SystemComponent

    Public Property DesignFlowRate As SizedVariable = New SizedFlowVariable
    Public Property MinimumFlowRate As New SizedVariable
    Public Property OverallEfficiency As New ProfileData
    Public Property PartLoad As New ProfileData
    Public Property Pressure As Double
    Public Property HeatGainFactor As Double
    Public Property DesignFlowType As tpdFlowRateType
    Public Property ManufacturerName As String = ""
    Public Property ProductName As String = ""
    Public Property ManufacturerLogo As Integer
End Class
