' Models a plant-room heat exchanger with two ports, an optional bypass side and a setpoint, and
' writes it to a TPD heat exchanger. Init gives each side a port owned by this component, with
' efficiency 1 and pressure drop 25. Bypass governs only how the setpoint is shown: with no
' bypass, Setpoint reads as an unused label and SetpointPosition as None. The stored values stay
' underneath and are cloned, exported and serialised as they are. TPDObject holds the TPD
' exchanger only after Export has run.
Imports System.ComponentModel
Imports System.Drawing.Design
Public Class compPlantExchanger
	Inherits compBase

    Private EfficiencyField As Double = 0
    ''' <summary>
    ''' Bypass and setpoint position are stored as Integers holding HeatExchangerBypassType values
    ''' and cast back on read.
    ''' </summary>
    Private BypassField As Integer = 0
    Private SetpointField As Double = 0
    Private SetpointPositionField As Integer = 0
    Private LeftPortField As compPort = Nothing
    Private RightPortField As compPort = Nothing

    Private rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Public Sub New()

        Init()

    End Sub

    Protected Overrides Sub Init()


        ' Setpoint is set through its String property, so 0 becomes text and is parsed back into
        ' SetpointField as 0.
        Efficiency = 1
        Bypass = tpdxEnums.HeatExchangerBypassType.None
        Setpoint = 0
        SetpointPosition = tpdxEnums.HeatExchangerBypassType.None

        ' Ports are created with this exchanger as owner; Clone replaces them and re-points their
        ' Parent.
        LeftPortField = New compPort(Me)
        RightPortField = New compPort(Me)


        LeftPort.Efficiency = 1
        LeftPort.PressureDrop = 25
        RightPort.Efficiency = 1
        RightPort.PressureDrop = 25

        Me.Name = rm.GetString("LBL_HeatExchanger")

    End Sub
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.PlantExchanger
        End Get
    End Property

    <Browsable(False)>
    <OurDisplayName("LBL_Efficiency01")>
    Public Property Efficiency As Double
        Set(value As Double)
            EfficiencyField = value
        End Set
        Get
            Return EfficiencyField
        End Get
    End Property
    <Browsable(False)>
    Public Property Bypass As tpdxEnums.HeatExchangerBypassType
        Set(value As tpdxEnums.HeatExchangerBypassType)
            BypassField = value
        End Set
        Get
            Return CType(BypassField, tpdxEnums.HeatExchangerBypassType)
        End Get
    End Property
    <Browsable(False)>
    Public Property Setpoint As String
        Get
            Dim strReturn As String = ""
            ' With no bypass the localized unused label is shown instead of the number; otherwise
            ' the value is formatted in the current culture.
            If Bypass = tpdxEnums.HeatExchangerBypassType.None Then
                strReturn = rm.GetString("LBL_Unused")
            Else
                strReturn = SetpointField.ToString
            End If
            Return strReturn
        End Get
        Set(ByVal Value As String)
            ' TryParse uses the current culture and writes 0 into the field when the text does not
            ' parse, so entering abc gives 0.
            Double.TryParse(Value, SetpointField)
        End Set
    End Property
    <Browsable(False)>
    Public Property SetpointPosition As tpdxEnums.HeatExchangerBypassType
        Set(value As tpdxEnums.HeatExchangerBypassType)
            SetpointPositionField = value
        End Set
        Get
            ' No bypass forces None on read, but the stored position is kept and returns once a
            ' bypass is set again.
            If Bypass = tpdxEnums.HeatExchangerBypassType.None Then
                Return tpdxEnums.HeatExchangerBypassType.None
            Else
                Return CType(SetpointPositionField, tpdxEnums.HeatExchangerBypassType)
            End If

        End Get
    End Property

    <Browsable(False), OurDisplayName("LBL_LeftPort"), [ReadOnly](True)>
    Public Property LeftPort As compPort
        Set(value As compPort)
            LeftPortField = value
        End Set
        Get
            Return LeftPortField
        End Get
    End Property

    <Browsable(False), OurDisplayName("LBL_RightPort"), [ReadOnly](True)>
    Public Property RightPort As compPort
        Set(value As compPort)
            RightPortField = value
        End Set
        Get
            Return RightPortField
        End Get
    End Property
    ''' <summary>
    ''' Unlike the CHP copy, this keeps the GUID and name. The stored setpoint and its position are
    ''' copied as they are, also while Bypass is None.
    ''' </summary>
    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase

        ' The constructor builds default ports, which the copied ports then replace.
        Dim cloned As New compPlantExchanger()

        cloned.LeftPort = Me.LeftPort.Clone
        cloned.GroupType = Me.GroupType
        cloned.GUID = Me.GUID
        cloned.Name = Me.Name
        cloned.RightPort = Me.RightPort.Clone
        cloned.Efficiency = Me.Efficiency
        cloned.Bypass = Me.Bypass
        cloned.SetpointPositionField = Me.SetpointPositionField
        cloned.SetpointField = Me.SetpointField


        ' Re-pointing Parent makes both copied ports belong to the new exchanger, whatever
        ' compPort.Clone left there.
        cloned.LeftPort.Parent = cloned
        cloned.RightPort.Parent = cloned

        Return cloned

    End Function

    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim OUT_EXCH As TPD.HeatExchanger
        If bAdd Then
            ' With bAdd, obj is a plant room that receives a new exchanger; otherwise obj is the
            ' existing TPD.HeatExchanger to overwrite.
            OUT_EXCH = DirectCast(obj, TPD.PlantRoom).AddHeatExchanger
        Else
            OUT_EXCH = DirectCast(obj, TPD.HeatExchanger)
        End If

        OUT_EXCH.Name = Name


        OUT_EXCH.BypassPosition = Bypass
        ' Each of the three bypass values maps to its TPD exchanger position; the left port's
        ' pressure drop goes to DesignPressureDrop1 and the right port's to DesignPressureDrop2.
        Select Case Bypass
            Case tpdxEnums.HeatExchangerBypassType.None : OUT_EXCH.BypassPosition = TPD.tpdExchangerPosition.tpdEXCHANGER_POSITION_NONE
            Case tpdxEnums.HeatExchangerBypassType.Left : OUT_EXCH.BypassPosition = TPD.tpdExchangerPosition.tpdEXCHANGER_POSITION_LEFT
            Case tpdxEnums.HeatExchangerBypassType.Right : OUT_EXCH.BypassPosition = TPD.tpdExchangerPosition.tpdEXCHANGER_POSITION_RIGHT
        End Select
        OUT_EXCH.DesignPressureDrop1 = LeftPort.PressureDrop
        OUT_EXCH.DesignPressureDrop2 = RightPort.PressureDrop
        OUT_EXCH.Efficiency.Value = Efficiency
        ' The raw setpoint is exported even with no bypass, while the position read through
        ' SetpointPosition is None in that case.
        OUT_EXCH.Setpoint.Value = SetpointField
        Select Case SetpointPosition
            Case tpdxEnums.HeatExchangerBypassType.None : OUT_EXCH.SetpointPosition = TPD.tpdExchangerPosition.tpdEXCHANGER_POSITION_NONE
            Case tpdxEnums.HeatExchangerBypassType.Left : OUT_EXCH.SetpointPosition = TPD.tpdExchangerPosition.tpdEXCHANGER_POSITION_LEFT
            Case tpdxEnums.HeatExchangerBypassType.Right : OUT_EXCH.SetpointPosition = TPD.tpdExchangerPosition.tpdEXCHANGER_POSITION_RIGHT
        End Select


        ' Keeps the TPD GUID and object on this component after export.
        GUID = OUT_EXCH.GUID
        TPDObject = OUT_EXCH
        Return OUT_EXCH
    End Function

    Public Overrides Sub Serialise(node As XmlWrapper)

        MyBase.Serialise(node)

        ' Raw fields are saved, so a setpoint and position hidden by a None bypass are kept in the
        ' file too; the ports are serialised as nested objects.
        node.Serialise("Efficiency", EfficiencyField)
        node.Serialise("Bypass", BypassField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("SetpointPosition", SetpointPositionField)
        node.Serialise(Of compPort)("LeftPort", LeftPortField)
        node.Serialise(Of compPort)("RightPort", RightPortField)

    End Sub
End Class
