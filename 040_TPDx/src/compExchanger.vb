' Models an exchanger with sensible and latent efficiencies, a latent exchange mode and an
' optional constant setpoint, and writes them to a TPD exchanger. Init replaces the field initial
' values with defaults of 0.7 sensible, 0 latent and a setpoint of 14. InitSpecial resets them for
' the Notional init type. IsSetpoint is read-only, so whether the setpoint is applied as constant
' is fixed by the Boolean constructor, or copied by Clone. Export and Serialise read the same
' fields.
Option Strict Off

Imports System.ComponentModel
Imports System.Drawing.Design

Public Class compExchanger : Inherits compBase

    Private SensibleEfficiencyField As Double = 0
    Private LatentEfficiencyField As Double = 0
    Private EnthLatentExchangeField As Boolean = False
    Private SetpointField As Double = 0
    Private isSetpointField As Boolean = False

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()

        Init()
    End Sub

    Public Sub New(bIS As Boolean)
        MyBase.New()

        Init()
        ' The flag is assigned after Init, and this constructor is the only public way to set it
        ' to True.
        isSetpointField = bIS
    End Sub

    Protected Overrides Sub Init()
        Name = rm.GetString("LBL_Exchanger")
        SensibleEfficiency = 0.7
        LatentEfficiency = 0
        Setpoint = 14
    End Sub

    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        ' Only the Notional type is handled; any other init type leaves the current values
        ' unchanged.
        Select Case type
            Case tpdxEnums.InitType.Notional
                SensibleEfficiency = 0.7
                LatentEfficiency = 0
                Setpoint = 150
        End Select

    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Exchanger
        End Get
    End Property

    Public ReadOnly Property IsSetpoint() As Boolean
        Get
            Return isSetpointField
        End Get
    End Property

    <Browsable(False)>
    Public Property SensibleEfficiency() As Double
        Get
            Return SensibleEfficiencyField
        End Get
        Set(dNew As Double)
            SensibleEfficiencyField = dNew
        End Set
    End Property
    <OurDisplayName("LBL_SensibleEfficiency")>
    Public Property SensibleEfficiencyConv() As String
        Get
            Return Converter.GetStringByValue(SensibleEfficiencyField, 213, 0, -1)
        End Get
        Set(sNew As String)
            Dim d As Double = Converter.GetValueByString(sNew, 213, -1, 0)
            SensibleEfficiencyField = d
        End Set
    End Property

    <Browsable(False)>
    Public Property LatentEfficiency() As Double
        Get
            Return LatentEfficiencyField
        End Get
        Set(dNew As Double)
            LatentEfficiencyField = dNew
        End Set
    End Property
    <OurDisplayName("LBL_LatentEfficiency")>
    Public Property LatentEfficiencyConv() As String
        Get
            Return Converter.GetStringByValue(LatentEfficiencyField, 213, 0, -1)
        End Get
        Set(sNew As String)
            Dim d As Double = Converter.GetValueByString(sNew, 213, -1, 0)
            LatentEfficiencyField = d
        End Set
    End Property

    Public Property EnthLatentExchange() As Boolean
        Get
            Return EnthLatentExchangeField
        End Get
        Set(bNew As Boolean)
            EnthLatentExchangeField = bNew
        End Set
    End Property

    <Browsable(False)>
    Public Property Setpoint() As Double
        Get
            Return SetpointField
        End Get
        Set(dNew As Double)
            SetpointField = dNew
        End Set
    End Property
    <OurDisplayName("LBL_Setpoint")>
    Public Property SetpointConv() As String
        Get
            Return Converter.GetStringByValue(SetpointField, 21, 0, -1)
        End Get
        Set(sNew As String)
            Dim d As Double = Converter.GetValueByString(sNew, 21, -1, 0)
            SetpointField = d
        End Set
    End Property

    Public Overrides Function Clone(ByVal sys As HVACBase, ByVal srcs As Dictionary(Of FuelSource, FuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        ' The private fields are assigned directly on the clone because IsSetpoint has no setter
        ' and EnthLatentExchange is copied without going through its property.
        Dim newcomp As New compExchanger()
        newcomp.GroupType = GroupType
        newcomp.GUID = GUID
        newcomp.LatentEfficiency = LatentEfficiency
        newcomp.SensibleEfficiency = SensibleEfficiency
        newcomp.Setpoint = Setpoint
        newcomp.isSetpointField = isSetpointField
        newcomp.EnthLatentExchangeField = EnthLatentExchangeField
        Return newcomp
    End Function

    Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim pre As TPD.Exchanger
        If (bAdd) Then
            pre = CType(obj, TPD.System).AddExchanger()
        Else
            pre = CType(obj, TPD.Exchanger)
        End If

        ' With EnthLatentExchange the latent side exchanges enthalpies; otherwise a constant
        ' latent efficiency is used. LatentEfficiency is written in both cases.
        If EnthLatentExchange = True Then
            pre.ExchLatType = TPD.tpdExchangerLatentType.tpdExchLatExchangeEnthalpies
        Else
            pre.ExchLatType = TPD.tpdExchangerLatentType.tpdExchLatConstEfficiency
        End If
        pre.LatentEfficiency.Value = LatentEfficiency
        pre.SensibleEfficiency.Value = SensibleEfficiency
        ' The setpoint value is always written, but the setpoint method is switched to constant
        ' only when IsSetpoint is true. Otherwise the exchanger keeps whatever setpoint method it
        ' already has.
        pre.Setpoint.Value = Setpoint

        If IsSetpoint Then
            pre.SetpointMethod = TPD.tpdSetpointMethod.tpdSetpointMethodConst
            pre.Setpoint.Value = Setpoint
        End If

        ' The component takes the exported exchanger's GUID and keeps the object in TPDObject.
        GUID = pre.GUID
        Me.TPDObject = pre

        Return pre
    End Function

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("SensibleEfficiency", SensibleEfficiencyField)
        node.Serialise("LatentEfficiency", LatentEfficiencyField)
        node.Serialise("EnthLatentExchange", EnthLatentExchangeField)
        node.Serialise("Setpoint", SetpointField)
        ' The read-only setpoint flag is persisted with the other fields so that it is stored
        ' alongside them.
        node.Serialise("isSetpoint", isSetpointField)
    End Sub

End Class
