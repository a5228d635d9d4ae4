' ASHRAE baseline system 9 reuses the heating-and-ventilation system unchanged and only fixes its
' type and display name; that type is what makes the base class link heating to a shared fuel
' group.
Imports edsl.Language.VB

Public Class npoSystem9
    Inherits npoHeatingVentilation

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal proj As Model)
        MyBase.New(proj)
    End Sub


#Region "Type"
    <OurCategory("LBL_System")> _
    <System.ComponentModel.Browsable(False)> _
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysBaseline9
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_ASHRAESys9FullName")
        End Get
    End Property
#End Region

End Class
