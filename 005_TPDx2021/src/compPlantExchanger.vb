' Models a plant heat exchanger with two sides, each a compPort with its own efficiency and
' pressure drop, plus an overall efficiency, a bypass position and a setpoint with its position.
' Init creates both ports and the defaults. Export maps bypass and setpoint positions onto TPD
' exchanger positions and stores the TPD object and its GUID. Clone copies the ports and raw
' fields, and Serialise writes them. While Bypass is None, the setpoint and its position read as
' unused or None, yet the stored values persist.
Imports System.ComponentModel
Imports System.Drawing.Design
Public Class compPlantExchanger
    Inherits plantCompBase

    Public Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        Init()
    End Sub

    ''' <summary>
    ''' Setpoint = 0 goes through the string property: 0 becomes "0", which TryParse reads as 0.
    ''' Both ports start at efficiency 1 and pressure drop 25.
    ''' </summary>
    Protected Overrides Sub Init()
        Efficiency = 1
        Bypass = tpdxEnums.HeatExchangerBypassType.None
        Setpoint = 0
        SetpointPosition = tpdxEnums.HeatExchangerBypassType.None

        LeftPortField = New compPort(Me)
        RightPortField = New compPort(Me)

        LeftPort.Efficiency = 1
        LeftPort.PressureDrop = 25

        RightPort.Efficiency = 1
        RightPort.PressureDrop = 25

        Name = RM.GetString("LBL_HeatExchanger")
    End Sub

    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
    End Sub

#Region "PropertyGridProperties"
    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.PlantExchanger
        End Get
    End Property

    Private EfficiencyField As Double
    <Browsable(False)>
    <OurDisplayName("LBL_Efficiency01")>
    Public Property Efficiency() As Double
        Get
            Return EfficiencyField
        End Get
        Set(ByVal y As Double)
            EfficiencyField = y
        End Set
    End Property

    ''' <summary>
    ''' Held as an Integer holding a HeatExchangerBypassType value; Serialise writes the raw number.
    ''' </summary>
    Private BypassField As Integer
    <Browsable(False)>
    Public Property Bypass() As tpdxEnums.HeatExchangerBypassType
        Get
            Return BypassField
        End Get
        Set(ByVal y As tpdxEnums.HeatExchangerBypassType)
            BypassField = y
        End Set
    End Property

    Private SetpointField As Double = 0
    <Browsable(False)>
    Public Property Setpoint() As String
        Get
            Dim disStr As String = ""

            If Bypass <> tpdxEnums.HeatExchangerBypassType.None Then
                disStr = SetpointField.ToString
            Else
                disStr = RM.GetString("LBL_Unused")
            End If

            Return disStr
        End Get
        Set(ByVal y As String)
            Double.TryParse(y, SetpointField)
        End Set
    End Property

    Private SetpointPositionField As Integer
    <Browsable(False)>
    Public Property SetpointPosition() As tpdxEnums.HeatExchangerBypassType
        Get
            If Bypass <> tpdxEnums.HeatExchangerBypassType.None Then
                Return SetpointPositionField
            Else
                Return tpdxEnums.HeatExchangerBypassType.None
            End If
        End Get
        Set(ByVal y As tpdxEnums.HeatExchangerBypassType)
            SetpointPositionField = y
        End Set
    End Property

    Private LeftPortField As compPort = Nothing
    <Browsable(False)>
    <[ReadOnly](True)>
    <OurDisplayName("LBL_LeftPort")>
    Public Property LeftPort() As compPort
        Get
            Return LeftPortField
        End Get
        Set(ByVal y As compPort)
            LeftPortField = y
        End Set
    End Property

    Private RightPortField As compPort = Nothing
    <Browsable(False)>
    <[ReadOnly](True)>
    <OurDisplayName("LBL_RightPort")>
    Public Property RightPort() As compPort
        Get
            Return RightPortField
        End Get
        Set(ByVal y As compPort)
            RightPortField = y
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Keeps the source's GUID and Name. The fuel-source and design-condition maps are not
    ''' consulted, since this component holds neither.
    ''' </summary>
    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Dim comp As New compPlantExchanger(parent)

        ' Replaces the port that Init created in the constructor.
        comp.LeftPort = LeftPort.Clone()

        comp.GroupType = GroupType

        comp.GUID = GUID
        comp.Name = Name

        comp.RightPort = RightPort.Clone()

        comp.Efficiency = Efficiency

        ' The raw fields are copied, because the getters of SetpointPosition and Setpoint mask
        ' the stored values while Bypass is None.
        comp.Bypass = Bypass
        comp.SetpointPositionField = SetpointPositionField
        comp.SetpointField = SetpointField

        ' Both cloned ports are re-parented so their Parent is the new component.
        comp.LeftPort.Parent = comp
        comp.RightPort.Parent = comp
        Return comp
    End Function

    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim HeatExchanger As TPD.HeatExchanger
        If bAdd Then
            Dim tpdPlantRoom As TPD.PlantRoom = DirectCast(obj, TPD.PlantRoom)
            HeatExchanger = tpdPlantRoom.AddHeatExchanger
        Else
            HeatExchanger = DirectCast(obj, TPD.HeatExchanger)
        End If

        HeatExchanger.Name = Name
        HeatExchanger.BypassPosition = Bypass
        ' Bypass None maps to the TPD auto position, Left and Right to their TPD counterparts.
        Select Case Bypass
            Case tpdxEnums.HeatExchangerBypassType.None
                HeatExchanger.BypassPosition = TPD.tpdExchangerPosition.tpdEXCHANGERAUTO
            Case tpdxEnums.HeatExchangerBypassType.Left
                HeatExchanger.BypassPosition = TPD.tpdExchangerPosition.tpdEXCHANGERLEFT
            Case tpdxEnums.HeatExchangerBypassType.Right
                HeatExchanger.BypassPosition = TPD.tpdExchangerPosition.tpdEXCHANGERRIGHT
        End Select
        HeatExchanger.DesignPressureDrop1 = LeftPort.PressureDrop
        HeatExchanger.DesignPressureDrop2 = RightPort.PressureDrop
        HeatExchanger.Efficiency.Value = Efficiency
        ' The raw setpoint is exported even while the Setpoint property reads Unused.
        HeatExchanger.Setpoint.Value = SetpointField

        ' Goes through the masking getter, so with Bypass None this exports as auto whatever
        ' position is stored.
        Select Case SetpointPosition
            Case tpdxEnums.HeatExchangerBypassType.None
                HeatExchanger.SetpointPosition = TPD.tpdExchangerPosition.tpdEXCHANGERAUTO
            Case tpdxEnums.HeatExchangerBypassType.Left
                HeatExchanger.SetpointPosition = TPD.tpdExchangerPosition.tpdEXCHANGERLEFT
            Case tpdxEnums.HeatExchangerBypassType.Right
                HeatExchanger.SetpointPosition = TPD.tpdExchangerPosition.tpdEXCHANGERRIGHT
        End Select
        GUID = HeatExchanger.GUID

        TPDObject = HeatExchanger

        Return HeatExchanger
    End Function

    ''' <summary>
    ''' Raw fields are written, so masked values survive a save; both ports are written as child
    ''' objects with this component passed alongside.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Efficiency", EfficiencyField)
        node.Serialise("Bypass", BypassField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("SetpointPosition", SetpointPositionField)
        node.Serialise("LeftPort", LeftPortField, Me)
        node.Serialise("RightPort", RightPortField, Me)
    End Sub
End Class
