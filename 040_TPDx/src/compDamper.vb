' Models a damper component whose only own setting is Capacity. Export adds or reuses a TPD damper
' and, only under UKBRStudio, writes Capacity with a fixed design flow; other clients mark the
' design flow as not populated. Serialise adds Capacity after the base fields.
Option Strict Off

Imports System.ComponentModel
Imports System.Drawing.Design

Public Class compDamper : Inherits compBase

    Private CapacityField As Double = 100
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()
        Init()
    End Sub

    Protected Overrides Sub Init()
        Name = rm.GetString("LBL_Damper")
    End Sub

    ''' <summary>
    ''' Left empty, so no init type changes a damper's settings.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Damper
        End Get
    End Property

    <Browsable(False)>
    Public Property Capacity() As Double
        Get
            Return CapacityField
        End Get
        Set(dNew As Double)
            ' Negative values are ignored and the previous capacity kept, e.g. setting -5 leaves
            ' the default 100.
            If dNew >= 0 Then
                CapacityField = dNew
            End If
        End Set
    End Property

    Public Overrides Function Clone(ByVal sys As HVACBase, ByVal srcs As Dictionary(Of FuelSource, FuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        ' Only GroupType, Name and Capacity are copied onto a freshly constructed damper.
        Dim newcomp As New compDamper()
        newcomp.GroupType = GroupType
        newcomp.Name = Name
        newcomp.Capacity = Capacity
        Return newcomp
    End Function

    Overrides Function Export(ByVal schematic As Object, ByVal bAdd As Boolean) As Object
        Dim damper As TPD.Damper
        If (bAdd) Then
            damper = CType(schematic, TPD.System).AddDamper()
        Else
            damper = CType(schematic, TPD.Damper)
        End If

        ' Capacity reaches the exported damper only under UKBRStudio.
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            damper.Capacity = Capacity
            damper.DesignFlowType = TPD.tpdFlowRateType.tpdDesignFlowFixed
        Else
            damper.DesignFlowType = TPD.tpdFlowRateType.tpdDesignFlowDoNotPopulate
        End If

        ' The component takes the exported damper's GUID and keeps the object in TPDObject.
        GUID = damper.GUID
        Me.TPDObject = damper

        Return damper
    End Function

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Capacity", CapacityField)
    End Sub

End Class
