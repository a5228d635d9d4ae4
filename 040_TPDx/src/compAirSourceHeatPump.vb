' Models an air-source heat pump for the plant room: it holds capacities, powers, fan load and
' sizing ratios, shows them in a property grid, and writes them to a TPD.AirSourceHeatPump. A -1
' in any of the five duty, power or fan fields marks the whole unit as sized. Sized then reports
' True, every sized-capable grid property shows the sized label, and Export sends sizing ratios
' instead of fixed values. The grid setters switch between the two modes, with RemoveSizing
' replacing leftover -1 markers by defaults once a concrete value is entered. Clone and Serialise
' each carry every private field, so a new field needs adding to both.
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class compAirSourceHeatPump
    Inherits compBase

    ''' <summary>
    ''' Setters compare incoming text against these same resource strings, so changing a label in
    ''' the resources changes which text switches a property between sized, value and ratio modes.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        ' Init runs after the field initialisers and overwrites them, leaving HeatDutyField at -1
        ' so a newly built heat pump starts out sized.
        Name = rm.GetString("LBL_AirSourceHeatPump")
        Init()
    End Sub

#Region "Propeties"
    ''' <summary>
    ''' A value of -1 in any of the first five fields is the sizing marker tested by Sized;
    ''' StandbyPowerField is never treated as sized.
    ''' </summary>
    Private HeatDutyField As Double = 0
    Private CoolDutyField As Double = 0
    Private HeatPowerField As Double = 0
    Private CoolPowerField As Double = 0
    Private FanLoadField As Double = 0
    Private StandbyPowerField As Double = 0


#End Region

    ''' <summary>
    ''' These are shared plant-room objects rather than owned copies: Clone remaps them through
    ''' dictionaries and Serialise stores them through SerialiseIndex against the project's lists.
    ''' </summary>
    Private DesignConditionField As DesignCondition = Nothing
    Private FuelSourceField As FuelSource = Nothing

    <Browsable(False)> Public Property DesignCondition As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(value As DesignCondition)
            DesignConditionField = value
        End Set
    End Property

    <Browsable(False)> Public Property FuelSource As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As FuelSource)
            FuelSourceField = value
        End Set
    End Property

    Public ReadOnly Property Sized As Boolean
        Get
            ' True when any one of the five fields holds -1. For example, HeatDutyField at -1 with
            ' CoolDutyField at 10000 still reports True, so marking one field sized switches all
            ' five displays.
            If HeatDutyField = -1 Or CoolDutyField = -1 Or HeatPowerField = -1 Or CoolPowerField = -1 Or FanLoadField = -1 Then Return True Else Return False
        End Get
    End Property

    Private Sub RemoveSizing()
        ' Only -1 markers are replaced (5000 for duties, 1000 for powers, 100 for fan load) and
        ' entered values are left alone, so Sized is False once this runs.
        If HeatDutyField = -1 Then HeatDutyField = 5000
        If CoolDutyField = -1 Then CoolDutyField = 5000
        If HeatPowerField = -1 Then HeatPowerField = 1000
        If CoolPowerField = -1 Then CoolPowerField = 1000
        If FanLoadField = -1 Then FanLoadField = 100
    End Sub

    Protected Overrides Sub Init()
        ' Only heat duty starts at -1, so after RemoveSizing the heat duty becomes 5000 while the
        ' cooling duty of 10000 and the powers of 5000 set here survive.
        HeatDutyField = -1
        CoolDutyField = 10000
        HeatPowerField = 5000
        CoolPowerField = 5000
        FanLoadField = 0
        StandbyPowerField = 0
        TypeField = 0
        HeatCoolDutyRatioField = -2000 'no used
        CoolEnergyInputRatioField = 0.5
        HeatEnergyInputRatioField = 0.5
        DutyFanLoadRatioField = 0
        CoolingSizeFractionField = 1
        HeatingSizeFractionField = 1
    End Sub

    ''' <summary>
    ''' Stored as the integer TypeField and cast to and from the enum; Export recognises only
    ''' MultiSplit, SingleSplit and VRF.
    ''' </summary>
    <OurDisplayName("LBL_Type")> _
    Public Property ASHPType As tpdxEnums.ASHPType
        Get
            Return TypeField
        End Get
        Set(ByVal value As tpdxEnums.ASHPType)
            TypeField = value
        End Set
    End Property

    <Browsable(False)> Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.ASHP
        End Get
    End Property

#Region "Heating Duty"
    Private TypeField As Integer = 0
    ''' <summary>
    ''' HeatCoolDutyRatioField doubles as a mode flag through the sentinels 0, -1000 and -2000,
    ''' which HeatCoolDutyRatio decodes into labels.
    ''' </summary>
    Private HeatCoolDutyRatioField As Double = 0
    Private CoolEnergyInputRatioField As Double = 0
    Private HeatEnergyInputRatioField As Double = 0
    Private DutyFanLoadRatioField As Double = 0
    Private CoolingSizeFractionField As Double = 0
    Private HeatingSizeFractionField As Double = 0

    <OurDisplayName("LBL_HeatingDuty")> _
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))> _
    Public Property HeatingDuty As String
        Get
            Dim ret As String = ""
            ' Shows the sized label whenever any of the five fields is sized, not only this one;
            ' otherwise the stored number is formatted through Converter.
            If Sized Then ret = rm.GetString("LBL_Sized") Else ret = Converter.GetStringByValue(HeatDutyField, 51, 0, -1)
            Return ret
        End Get
        Set(ByVal value As String)
            ' The sized label marks only this field with -1. The value label resets it to 5000 and
            ' clears every other marker. Any other text is parsed as a number and also clears all
            ' markers, so entering one value takes the whole unit out of sizing.
            If value = rm.GetString("LBL_Sized") Then
                HeatDutyField = -1
            ElseIf value = rm.GetString("LBL_Value") Then
                HeatDutyField = 5000
                RemoveSizing()
            Else
                HeatDutyField = Converter.GetValueByString(value, 51, -1, 0)
                RemoveSizing()
            End If
            ' Redrawing is needed because this change alters what the other sized-capable
            ' properties display.
            If Not ActiveGrid Is Nothing Then ActiveGrid.Refresh()
        End Set
    End Property

    <OurDisplayName("LBL_HeatingCoolingDutyRatio")> _
    <Editor(GetType(HeatPumpRatioCombo), GetType(UITypeEditor))> _
    Public Property HeatCoolDutyRatio As String
        Get
            ' Each sentinel maps to its mode label, and every other value is formatted as a plain
            ' number.
            Select Case HeatCoolDutyRatioField
                Case 0 : Return rm.GetString("LBL_CoolingOnly")
                Case -1000 : Return rm.GetString("LBL_HeatingOnly")
                Case -2000 : Return rm.GetString("LBL_NotUsed")
                Case Else : Return Converter.GetStringByValue(HeatCoolDutyRatioField, 0, 0, -1)
            End Select
        End Get
        Set(ByVal value As String)
            Select Case value
                Case rm.GetString("LBL_CoolingOnly") : HeatCoolDutyRatioField = 0
                Case rm.GetString("LBL_HeatingOnly") : HeatCoolDutyRatioField = -1000
                Case rm.GetString("LBL_NotUsed") : HeatCoolDutyRatioField = -2000
                Case Else
                    HeatCoolDutyRatioField = Converter.GetValueByString(value, 0, -1, 0)
                    ' Numeric input that converts to zero or less is stored as 1, so the sentinels
                    ' can only be reached through their labels. For example, an entry converting
                    ' to 0 becomes 1 rather than meaning cooling only.
                    If HeatCoolDutyRatioField <= 0 Then HeatCoolDutyRatioField = 1
            End Select
        End Set
    End Property

    <OurDisplayName("LBL_CoolingEnergyInputRatio")> _
    Public Property CoolInputRatio As Double
        Get
            Return CoolEnergyInputRatioField
        End Get
        Set(ByVal value As Double)
            CoolEnergyInputRatioField = value
        End Set
    End Property

    <OurDisplayName("LBL_HeatingEnergyInputRatio")> _
    Public Property HeatInputRatio As Double
        Get
            Return HeatEnergyInputRatioField
        End Get
        Set(ByVal value As Double)
            HeatEnergyInputRatioField = value
        End Set
    End Property

    <OurDisplayName("LBL_DutyFanLoadRatio")> _
    Public Property DutyFanLoadRatio As Double
        Get
            Return DutyFanLoadRatioField
        End Get
        Set(ByVal value As Double)
            DutyFanLoadRatioField = value
        End Set
    End Property

    <OurDisplayName("LBL_CoolingSizeFraction")> _
    Public Property CoolingSizeFraction As Double
        Get
            Return CoolingSizeFractionField
        End Get
        Set(ByVal value As Double)
            CoolingSizeFractionField = value
        End Set
    End Property

    <OurDisplayName("LBL_HeatingSizeFraction")> _
    Public Property HeatingSizeFraction As Double
        Get
            Return HeatingSizeFractionField
        End Get
        Set(ByVal value As Double)
            HeatingSizeFractionField = value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Raw, unconverted standby power, hidden from the grid and read by Export; StandbyPowerEx is
    ''' the visible, converted view of the same field.
    ''' </summary>
    <Browsable(False)> Public Property StandbyPower As Double
        Get
            Return StandbyPowerField
        End Get
        Set(value As Double)
            StandbyPowerField = value
        End Set
    End Property


    <OurDisplayName("LBL_StandbyPower")> _
    Public Property StandbyPowerEx As String
        Get
            Return Converter.GetStringByValue(StandbyPowerField, 51, 0, -1)
        End Get
        Set(value As String)
            StandbyPowerField = Converter.GetValueByString(value, 51, -1, 0)
        End Set
    End Property

    <OurDisplayName("LBL_CoolingDuty")> _
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))> _
    Public Property CoolingDuty As String
        Get
            Dim ret As String = ""
            If Sized Then ret = rm.GetString("LBL_Sized") Else ret = Converter.GetStringByValue(CoolDutyField, 51, 0, -1)
            Return ret
        End Get
        Set(ByVal value As String)
            ' Follows the same three-way rule as HeatingDuty, with the value label resetting
            ' cooling duty to 5000.
            If value = rm.GetString("LBL_Sized") Then
                CoolDutyField = -1
            ElseIf value = rm.GetString("LBL_Value") Then
                CoolDutyField = 5000
                RemoveSizing()
            Else
                CoolDutyField = Converter.GetValueByString(value, 51, -1, 0)
                RemoveSizing()
            End If
            If Not ActiveGrid Is Nothing Then ActiveGrid.Refresh()
        End Set
    End Property
    <OurDisplayName("LBL_HeatingPower")> _
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))> _
    Public Property HeatingPower As String
        Get
            Dim ret As String = ""
            If Sized Then ret = rm.GetString("LBL_Sized") Else ret = Converter.GetStringByValue(HeatPowerField, 51, 0, -1)
            Return ret
        End Get
        Set(ByVal value As String)
            ' Follows the same rule; the value label resets heating power to 1000 before clearing
            ' the other markers.
            If value = rm.GetString("LBL_Sized") Then
                HeatPowerField = -1
            ElseIf value = rm.GetString("LBL_Value") Then
                HeatPowerField = 1000
                RemoveSizing()
            Else
                HeatPowerField = Converter.GetValueByString(value, 51, -1, 0)
                RemoveSizing()
            End If
            If Not ActiveGrid Is Nothing Then ActiveGrid.Refresh()
        End Set
    End Property
    <OurDisplayName("LBL_CoolingPower")> _
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))> _
    Public Property CoolingPower As String
        Get
            Dim ret As String = ""
            If Sized Then ret = rm.GetString("LBL_Sized") Else ret = Converter.GetStringByValue(CoolPowerField, 51, 0, -1)
            Return ret
        End Get
        Set(ByVal value As String)
            ' Follows the same rule; the value label resets cooling power to 1000.
            If value = rm.GetString("LBL_Sized") Then
                CoolPowerField = -1
            ElseIf value = rm.GetString("LBL_Value") Then
                CoolPowerField = 1000
                RemoveSizing()
            Else
                CoolPowerField = Converter.GetValueByString(value, 51, -1, 0)
                RemoveSizing()
            End If
            If Not ActiveGrid Is Nothing Then ActiveGrid.Refresh()
        End Set
    End Property
    <OurDisplayName("LBL_FanLoad")> _
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))> _
    Public Property FanLoad As String
        Get
            Dim ret As String = ""
            If Sized Then ret = rm.GetString("LBL_Sized") Else ret = Converter.GetStringByValue(FanLoadField, 51, 0, -1)
            Return ret
        End Get
        Set(ByVal value As String)
            ' Follows the same rule; the value label resets fan load to 100.
            If value = rm.GetString("LBL_Sized") Then
                FanLoadField = -1
            ElseIf value = rm.GetString("LBL_Value") Then
                FanLoadField = 100
                RemoveSizing()
            Else
                FanLoadField = Converter.GetValueByString(value, 51, -1, 0)
                RemoveSizing()
            End If
            If Not ActiveGrid Is Nothing Then ActiveGrid.Refresh()
        End Set
    End Property

    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        ' The new instance runs Init in its constructor, and every field is then overwritten with
        ' this one's, including the GUID.
        Dim tmpBase As New compAirSourceHeatPump
        tmpBase.Name = Me.Name
        tmpBase.GroupType = Me.GroupType
        tmpBase.HeatDutyField = Me.HeatDutyField
        tmpBase.CoolDutyField = Me.CoolDutyField
        tmpBase.HeatPowerField = Me.HeatPowerField
        tmpBase.CoolPowerField = Me.CoolPowerField
        tmpBase.FanLoadField = Me.FanLoadField
        tmpBase.StandbyPowerField = Me.StandbyPowerField
        tmpBase.TypeField = Me.TypeField
        tmpBase.HeatCoolDutyRatioField = Me.HeatCoolDutyRatioField
        tmpBase.CoolEnergyInputRatioField = Me.CoolEnergyInputRatioField
        tmpBase.HeatEnergyInputRatioField = Me.HeatEnergyInputRatioField
        tmpBase.DutyFanLoadRatioField = Me.DutyFanLoadRatioField
        tmpBase.CoolingSizeFractionField = Me.CoolingSizeFractionField
        tmpBase.HeatingSizeFractionField = Me.HeatingSizeFractionField
        tmpBase.GUID = Me.GUID
        ' When a map is supplied, it must contain the current object as a key, or the Dictionary
        ' indexer throws KeyNotFoundException. When the map is Nothing, the clone keeps Nothing.
        ' sys and grps are not read.
        If Not Me.DesignCondition Is Nothing And Not dcs Is Nothing Then tmpBase.DesignCondition = dcs(Me.DesignCondition)
        If Not Me.FuelSource Is Nothing And Not srcs Is Nothing Then tmpBase.FuelSource = srcs(Me.FuelSource)
        Return tmpBase
    End Function

    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim x As TPD.AirSourceHeatPump
        ' When bAdd is True, a new heat pump is created in the plant room passed as obj; otherwise
        ' obj must already be a TPD.AirSourceHeatPump, and it is updated in place.
        If bAdd Then
            x = CType(obj, TPD.PlantRoom).AddAirSourceHeatPump
        Else
            x = CType(obj, TPD.AirSourceHeatPump)
            Dim y As TPD.PlantRoom = x.GetPlantRoom
        End If

        x.Name = Name
        ' Any other enum value leaves the exported type as it already was.
        Select Case ASHPType
            Case tpdxEnums.ASHPType.MultiSplit : x.Type = TPD.tpdHeatPumpType.kMultiSplit
            Case tpdxEnums.ASHPType.SingleSplit : x.Type = TPD.tpdHeatPumpType.kSingleSplit
            Case tpdxEnums.ASHPType.VRF : x.Type = TPD.tpdHeatPumpType.kVariableRefrigerantFlow
        End Select
        x.StandbyPower = StandbyPower
        ' The fuel source goes into slot 1, and only when one is linked.
        If Not FuelSource Is Nothing Then x.SetFuelSource(1, FuelSource.TPDObject)

        ' Sized mode exports only the ratios and fractions, plus the design condition if one is
        ' set, and HeatCoolDutyRatioField sentinels such as -2000 pass through unchanged. Fixed
        ' mode exports the five stored values and leaves the ratios unsent.
        If Sized Then
            x.CoolingCapacity.Type = TPD.tpdSizedVariable.kSized
            x.HeatCoolDutyRatio = HeatCoolDutyRatioField
            x.CoolCapPowRatio = CoolEnergyInputRatioField
            x.HeatCapPowRatio = HeatEnergyInputRatioField
            x.MaxDemFanRatio = DutyFanLoadRatioField
            x.CoolingCapacity.SizeFraction = CoolingSizeFractionField
            x.HeatSizeFraction = HeatingSizeFractionField
            If Not DesignCondition Is Nothing Then x.CoolingCapacity.AddDesignCondition(DesignCondition.TPDObject)
        Else
            x.CoolingCapacity.Type = TPD.tpdSizedVariable.kValue
            x.CoolingCapacity.Value = CoolDutyField
            x.CoolingPower.Value = CoolPowerField


            x.HeatingCapacity.Value = HeatDutyField
            x.HeatingPower.Value = HeatPowerField

            x.CondenserFanLoad.Value = FanLoadField
        End If

        ' GUID and TPDObject are taken from the exported object, so this component afterwards
        ' refers to the TPD object just written.
        GUID = x.GUID
        TPDObject = x
        Return x
    End Function

    ''' <summary>
    ''' Serialise passes this setter, and SetFuelSource below, as callbacks to SerialiseIndex so
    ''' that it can assign the field.
    ''' </summary>
    Public Sub SetDesignCondition(y As DesignCondition)
        DesignConditionField = y
    End Sub
    Public Sub SetFuelSource(y As FuelSource)
        FuelSourceField = y
    End Sub


    Public Overrides Sub Serialise(node As XmlWrapper)
        ' The base data is written first, then every field under a fixed name; those names are the
        ' keys in the XML node, so renaming one changes the stored layout.
        MyBase.Serialise(node)
        node.Serialise("HeatDuty", HeatDutyField)
        node.Serialise("CoolDuty", CoolDutyField)
        node.Serialise("HeatPower", HeatPowerField)
        node.Serialise("CoolPower", CoolPowerField)
        node.Serialise("FanLoad", FanLoadField)
        node.Serialise("StandbyPower", StandbyPowerField)
        node.Serialise("HeatCoolDutyRatio", HeatCoolDutyRatioField)
        node.Serialise("CoolEnergyInputRatio", CoolEnergyInputRatioField)
        node.Serialise("HeatEnergyInputRatio", HeatEnergyInputRatioField)
        node.Serialise("DutyFanLoadRatio", DutyFanLoadRatioField)
        node.Serialise("CoolingSizeFraction", CoolingSizeFractionField)
        node.Serialise("HeatingSizeFraction", HeatingSizeFractionField)
        node.Serialise("Type", TypeField)
        ' The design condition and fuel source are handed to SerialiseIndex with the project's
        ' plant-room lists and a setter callback, rather than written as values.
        node.SerialiseIndex("DesignCondition", TheProject.Plantroom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)
        node.SerialiseIndex("FuelSource", TheProject.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
    End Sub
End Class
