' Holds a heat exchanger's sensible and latent efficiencies, setpoint and two options, enthalpy
' latent exchange and heating-only operation, and writes them to a TPD exchanger. Init sets the
' defaults at construction, and InitSpecial can replace some of them for a notional setup. The bIS
' argument fixes at construction whether export uses the air-in setpoint method. That flag is
' exposed read-only as IsSetpoint, copied by Clone and written by Serialise.
Option Strict Off
Option Explicit On
Imports System.Drawing.Design

Public Class compExchanger
    Inherits sysCompBase

    Sub New(ByVal sys As HVACBase, Optional ByVal bIS As Boolean = False)
        MyBase.New(sys)
        Init()
        ' Init runs first and does not touch this flag, so the order of these two lines does not
        ' matter for it.
        isSetpointField = bIS
    End Sub

    Protected Overrides Sub Init()
        Name = RM.GetString("LBL_Exchanger")
        ' These defaults replace the field initialisers of 0, and Clone or InitSpecial can later
        ' overwrite them.
        SensibleEfficiency = 0.7
        LatentEfficiency = 0
        Setpoint = 14

    End Sub

    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        ' Only the Notional type changes anything: latent efficiency becomes 0, setpoint becomes
        ' 150 and heating-only is turned on. Sensible efficiency keeps its Init value, and any
        ' other type makes no change.
        Select Case type
            Case tpdxEnums.InitType.Notional
                LatentEfficiency = 0
                Setpoint = 150
                HeatingOnly = True
        End Select
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            ComponentType = tpdxEnums.ComponentType.Exchanger
        End Get
    End Property

    Public ReadOnly Property IsSetpoint() As Boolean
        Get
            Return isSetpointField
        End Get
    End Property
    Private isSetpointField As Boolean = False

    <System.ComponentModel.Browsable(False)> Public Property SensibleEfficiency() As Double
        Get
            Return SensibleEfficiencyField
        End Get
        Set(ByVal Value As Double)
            SensibleEfficiencyField = Value
        End Set
    End Property
    Private SensibleEfficiencyField As Double = 0

    <OurDisplayName("LBL_SensibleEfficiency")> Public Property SensibleEfficiencyConv() As String
        Get
            Return Converter.GetStringByValue(SensibleEfficiencyField, 213, _
            0, -1)
        End Get
        Set(ByVal Value As String)
            Dim d As Double = CDbl(Converter.GetValueByString(Value, 213, -1, 0))
            SensibleEfficiencyField = d
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property LatentEfficiency() As Double
        Get
            Return LatentEfficiencyField
        End Get
        Set(ByVal Value As Double)
            LatentEfficiencyField = Value
        End Set
    End Property
    Private LatentEfficiencyField As Double = 0

    <OurDisplayName("LBL_LatentEfficiency")> Public Property LatentEfficiencyConv() As String
        Get
            Return Converter.GetStringByValue(LatentEfficiencyField, 213, _
            0, -1)
        End Get
        Set(ByVal Value As String)
            Dim d As Double = CDbl(Converter.GetValueByString(Value, 213, -1, 0))
            LatentEfficiencyField = d
        End Set
    End Property

    Public Property EnthLatentExchange() As Boolean
        Get
            Return EnthLatentExchangeField
        End Get
        Set(ByVal Value As Boolean)
            EnthLatentExchangeField = Value
        End Set
    End Property
    Private EnthLatentExchangeField As Boolean = False

    <System.ComponentModel.Browsable(False)> Public Property Setpoint() As Double
        Get
            Return SetpointField
        End Get
        Set(ByVal Value As Double)
            SetpointField = Value
        End Set
    End Property
    Private SetpointField As Double = 0

    <OurDisplayName("LBL_Setpoint")> Public Property SetpointConv() As String
        Get
            Return Converter.GetStringByValue(SetpointField, 21, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim d As Double = CDbl(Converter.GetValueByString(Value, 21, -1, 0))
            SetpointField = d
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property HeatingOnly() As Boolean
        Get
            Return HeatingOnlyField
        End Get
        Set(ByVal Value As Boolean)
            HeatingOnlyField = Value
        End Set
    End Property
    Private HeatingOnlyField As Boolean = False

    <OurDisplayName("LBL_HeatingOnly"), System.ComponentModel.Editor(GetType(YesNoCombo), GetType(System.Drawing.Design.UITypeEditor))> Public Property HeatingOnlyDisplay() As String
        Get
            If HeatingOnlyField = True Then
                HeatingOnlyDisplay = RM.GetString("LBL_Yes")
            Else
                HeatingOnlyDisplay = RM.GetString("LBL_No")
            End If
        End Get
        Set(ByVal Value As String)
            ' Any text other than the localised Yes label stores False.
            If Value = RM.GetString("LBL_Yes") Then
                HeatingOnlyField = True
            Else
                HeatingOnlyField = False
            End If
        End Set
    End Property

    Public Overrides Function Clone(ByVal sys As HVACBase, ByVal dcs As Dictionary(Of DesignCondition, DesignCondition), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        ' The object initialiser runs inside the class, so it can set private fields directly.
        ' This lets it replace the constructor's default isSetpoint of False with the source's
        ' flag.
        Return New compExchanger(sys) With {.GroupType = Me.GroupType, .GUID = Me.GUID, .LatentEfficiency = Me.LatentEfficiency, .SensibleEfficiency = Me.SensibleEfficiency, .Setpoint = Me.Setpoint, .isSetpointField = Me.isSetpointField, .HeatingOnlyField = Me.HeatingOnlyField, .EnthLatentExchangeField = Me.EnthLatentExchangeField}
    End Function

    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim hx As TPD.Exchanger
        If bAdd = True Then
            hx = CType(obj, TPD.System).AddExchanger
        Else
            hx = CType(obj, TPD.Exchanger)
        End If
        ' The latent type is enthalpy only when EnthLatentExchange is True and none otherwise.
        ' LatentEfficiency is written in both cases.
        If EnthLatentExchange = True Then
            hx.ExchLatType = TPD.tpdExchangerLatentType.SI_ExchLatEnth

        Else
            hx.ExchLatType = TPD.tpdExchangerLatentType.SI_ExchLatNone
        End If
        hx.LatentEfficiency.Value = (LatentEfficiency)
        hx.SensibleEfficiency.Value = (SensibleEfficiency)
        hx.Setpoint.Value = (Setpoint)
        ' Only an exchanger built as a setpoint exchanger switches TPD to the air-in setpoint
        ' method. The setpoint value is written in either case.
        If IsSetpoint = True Then
            hx.SetpointMethod = TPD.tpdSetpointMethod.SI_SetpointAirIn
            hx.Setpoint.Value = Setpoint
        End If

        If HeatingOnly = True Then
            ' ORs the heating-only bit into the existing flags, so other bits on an updated
            ' exchanger are kept. When HeatingOnly is False the flags are left as they were.
            hx.Flags = hx.Flags Or TPD.IExchangerConsts.EX_Heating_Only
        End If

        Me.GUID = hx.GUID
        TPDObject = hx
        Return hx
    End Function

    ''' <summary>
    ''' Writes the base data first, then each exchanger field under its own key, including the
    ''' isSetpoint flag that is otherwise fixed at construction.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("SensibleEfficiency", SensibleEfficiencyField)
        node.Serialise("LatentEfficiency", LatentEfficiencyField)
        node.Serialise("EnthLatentExchange", EnthLatentExchangeField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("isSetpoint", isSetpointField)
        node.Serialise("HeatingOnly", HeatingOnlyField)
    End Sub
End Class
