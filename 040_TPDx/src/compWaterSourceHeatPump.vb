' Models a water source heat pump for a property grid, XML and TPD export. Its four duty and power
' fields share one sized mode. Any of them at -1 makes Sized true, all four properties then show
' the sized label, and Export marks the cooling capacity as sized instead of writing fixed values.
' A numeric edit calls RemoveSizing, which gives the remaining -1 fields defaults so the unit
' leaves sized mode as a whole. The design condition and fuel source reference the project's
' plant-room lists: Clone remaps them and Serialise stores them by index.
Imports System.ComponentModel
Imports System.Drawing.Design
Public Class compWaterSourceHeatPump
    Inherits compBase
    Private HeatDutyField As Double = 0.0#
    Private CoolDutyField As Double = 0.0#
    Private HeatPowerField As Double = 0.0#
    Private CoolPowerField As Double = 0.0#
    Private StandbyPowerField As Double = 0.0#
    Private HeatCoolDutyRatioField As Double = 0.0#
    Private CoolEnergyInputRatioField As Double = 0.0#
    Private HeatEnergyInputRatioField As Double = 0.0#
    Private CoolingSizeFractionField As Double = 0.0#
    Private HeatingSizeFractionField As Double = 0.0#
    ''' <summary>
    ''' Stored as Integer and exposed as tpdxEnums.ASHPType through the ASHPType property.
    ''' </summary>
    Private TypeField As Integer = 0  ' ASHPType
    'the sizing condition
    Private DesignConditionField As DesignCondition = Nothing

    'the fuel source
    Private FuelSourceField As FuelSource = Nothing
    ''' <summary>
    ''' Every sized, value and ratio label compared in the setters comes from this manager, so
    ''' display and input use the same text.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager
    Public Sub New()
        MyBase.New()

        Name = rm.GetString("LBL_WaterSourceHeatPump")
        Init()
    End Sub

    <Browsable(False)>
    Public Property DesignCondition() As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(value As DesignCondition)
            DesignConditionField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property FuelSource() As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As FuelSource)
            FuelSourceField = value
        End Set
    End Property

    ''' <summary>
    ''' True when any one of the four fields holds -1, not only when all do. Init sets only
    ''' HeatDutyField to -1 while CoolDutyField is 10000, yet a new pump already reports sized.
    ''' </summary>
    Public ReadOnly Property Sized() As Boolean
        Get
            If HeatDutyField = -1 Or CoolDutyField = -1 Or HeatPowerField = -1 Or CoolPowerField = -1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Gives each field still at -1 a default: 5000 for duties, 1000 for powers. Fields holding
    ''' real numbers are left alone. Without this, one numeric edit would leave the others at -1 and
    ''' Sized would stay true.
    ''' </summary>
    Private Sub RemoveSizing()
        If HeatDutyField = -1 Then HeatDutyField = 5000
        If CoolDutyField = -1 Then CoolDutyField = 5000
        If HeatPowerField = -1 Then HeatPowerField = 1000
        If CoolPowerField = -1 Then CoolPowerField = 1000
    End Sub
    ''' <summary>
    ''' New pumps start sized because HeatDutyField is -1. The cool duty of 10000 and the powers of
    ''' 5000 only appear once a numeric edit clears sizing. HeatCoolDutyRatioField starts at the
    ''' sentinel -2000, shown as not used.
    ''' </summary>
    Protected Overrides Sub Init()

        HeatDutyField = -1
        CoolDutyField = 10000
        HeatPowerField = 5000
        CoolPowerField = 5000
        StandbyPowerField = 0
        TypeField = 0  ' ASHPType
        HeatCoolDutyRatioField = -2000
        CoolEnergyInputRatioField = 0.5
        HeatEnergyInputRatioField = 0.5
        CoolingSizeFractionField = 1.0
        HeatingSizeFractionField = 1.0

    End Sub

    <OurDisplayName("LBL_Type")>
    Public Property ASHPType As tpdxEnums.ASHPType
        Get
            ' The Integer field is converted to the enum on read; a stored number with no enum
            ' member comes back unnamed.
            Return TypeField
        End Get
        Set(value As tpdxEnums.ASHPType)
            TypeField = value
        End Set
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.WSHP
        End Get
    End Property

    <OurDisplayName("LBL_HeatingDuty")>
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property HeatingDuty() As String
        Get
            Dim s As String = ""
            If Sized Then
                s = rm.GetString("LBL_Sized")	   '"Sized"
            Else
                s = Converter.GetStringByValue(HeatDutyField, 51, 0, -1)
            End If
            Return s
        End Get
        Set(value As String)
            ' The sized label sets only this field to -1, which is enough to switch all four
            ' properties to sized. LBL_Value seeds 5000, and other text is parsed with Converter
            ' code 51; both then clear sizing on the other three fields.
            If value = rm.GetString("LBL_Sized") Then	 '"Sized"
                HeatDutyField = -1.0#
            ElseIf value = rm.GetString("LBL_Value") Then
                HeatDutyField = 5000
                RemoveSizing()
            Else
                HeatDutyField = Converter.GetValueByString(value, 51, -1, 0)
                RemoveSizing()
            End If
            ' The refresh matters because the displayed text of the other three sized properties
            ' depends on this field through Sized.
            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()

        End Set
    End Property

    <OurDisplayName("LBL_HeatingCoolingDutyRatio")>
    <Editor(GetType(HeatPumpRatioCombo), GetType(UITypeEditor))>
    Public Property HeatCoolDutyRatio() As String
        Get
            Dim s As String
            ' Exact Double matches select the three sentinels 0, -1000 and -2000. Any other value
            ' is formatted with Converter code 0.
            Select Case HeatCoolDutyRatioField
                Case 0.0#
                    s = rm.GetString("LBL_CoolingOnly")	 '"Cooling Only"
                Case -1000
                    s = rm.GetString("LBL_HeatingOnly")   '"Heating Only"
                Case -2000
                    s = rm.GetString("LBL_NotUsed")	  '"Not Used"
                Case Else
                    s = Converter.GetStringByValue(HeatCoolDutyRatioField, 0, 0, -1)
            End Select
            Return s
        End Get
        Set(value As String)
            Select Case value
                Case rm.GetString("LBL_CoolingOnly")	   '"Cooling Only"
                    HeatCoolDutyRatioField = 0.0#
                Case rm.GetString("LBL_HeatingOnly")   '"Heating Only"
                    HeatCoolDutyRatioField = -1000
                Case rm.GetString("LBL_NotUsed")	   '"Not Used"
                    HeatCoolDutyRatioField = -2000
                Case Else
                    HeatCoolDutyRatioField = Converter.GetValueByString(value, 0, -1, 0)
                    ' A parsed ratio at or below zero becomes 1.0, so typed input can never land
                    ' on a sentinel. Text that converts to -3 stores 1.0 and shows as that number,
                    ' not as heating only.
                    If HeatCoolDutyRatioField <= 0.0# Then HeatCoolDutyRatioField = 1.0#
            End Select

        End Set
    End Property

    <OurDisplayName("LBL_CoolingEnergyInputRatio")>
    Public Property CoolInputRatio() As Double
        Get
            Return CoolEnergyInputRatioField
        End Get
        Set(value As Double)
            CoolEnergyInputRatioField = value
        End Set
    End Property

    <OurDisplayName("LBL_HeatingEnergyInputRatio")>
    Public Property HeatInputRatio() As Double
        Get
            Return HeatEnergyInputRatioField
        End Get
        Set(value As Double)
            HeatEnergyInputRatioField = value
        End Set
    End Property

    <OurDisplayName("LBL_CoolingSizeFraction")>
    Public Property CoolingSizeFraction() As Double
        Get
            Return CoolingSizeFractionField
        End Get
        Set(value As Double)
            CoolingSizeFractionField = value
        End Set
    End Property


    <OurDisplayName("LBL_HeatingSizeFraction")>
    Public Property HeatingSizeFraction() As Double
        Get
            Return HeatingSizeFractionField
        End Get
        Set(value As Double)
            HeatingSizeFractionField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property StandbyPower() As Double
        Get
            Return StandbyPowerField
        End Get
        Set(value As Double)
            StandbyPowerField = value
        End Set
    End Property

    ''' <summary>
    ''' Grid text for the hidden StandbyPower, using Converter code 51 like the duty and power
    ''' fields.
    ''' </summary>
    <OurDisplayName("LBL_StandbyPower")>
    Public Property StandbyPowerEx() As String
        Get
            Return Converter.GetStringByValue(StandbyPowerField, 51, 0, -1)
        End Get
        Set(value As String)
            StandbyPowerField = Converter.GetValueByString(value, 51, -1, 0)
        End Set
    End Property


    <OurDisplayName("LBL_CoolingDuty")>
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property CoolingDuty() As String
        Get
            Dim s As String = ""
            If Sized Then
                s = rm.GetString("LBL_Sized")	'"Sized"
            Else
                s = Converter.GetStringByValue(CoolDutyField, 51, 0, -1)
            End If
            Return s
        End Get
        Set(value As String)
            ' Same three-way choice as HeatingDuty, seeding 5000 on LBL_Value.
            If value = rm.GetString("LBL_Sized") Then	 '"Sized"
                CoolDutyField = -1.0#
            ElseIf value = rm.GetString("LBL_Value") Then
                CoolDutyField = 5000
                RemoveSizing()
            Else
                CoolDutyField = Converter.GetValueByString(value, 51, -1, 0)
                RemoveSizing()
            End If
            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()

        End Set
    End Property

    <OurDisplayName("LBL_HeatingPower")>
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property HeatingPower() As String
        Get
            Dim s As String = ""
            If Sized Then
                s = rm.GetString("LBL_Sized")   '"Sized"
            Else
                s = Converter.GetStringByValue(HeatPowerField, 51, 0, -1)
            End If
            Return s
        End Get
        Set(value As String)
            If value = rm.GetString("LBL_Sized") Then	 '"Sized"
                HeatPowerField = -1.0#
            ElseIf value = rm.GetString("LBL_Value") Then
                ' The power properties seed 1000 rather than 5000, matching the RemoveSizing
                ' defaults for powers.
                HeatPowerField = 1000
                RemoveSizing()
            Else
                HeatPowerField = Converter.GetValueByString(value, 51, -1, 0)
                RemoveSizing()
            End If
            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()

        End Set
    End Property

    <OurDisplayName("LBL_CoolingPower")>
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property CoolingPower() As String
        Get
            Dim s As String = ""
            If Sized Then
                s = rm.GetString("LBL_Sized")	 '"Sized"
            Else
                s = Converter.GetStringByValue(CoolPowerField, 51, 0, -1)
            End If


            Return s
        End Get
        Set(value As String)
            If value = rm.GetString("LBL_Sized") Then	 '"Sized"
                CoolPowerField = -1.0#
            ElseIf value = rm.GetString("LBL_Value") Then
                CoolPowerField = 1000
                RemoveSizing()
            Else
                CoolPowerField = Converter.GetValueByString(value, 51, -1, 0)
                RemoveSizing()
            End If
            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()

        End Set
    End Property


    ''' <summary>
    ''' Backing fields are copied directly, so no setter, RemoveSizing or grid refresh runs, and a
    ''' sized source gives a sized clone. The clone shares the source's GUID.
    ''' </summary>
    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim cln As New compWaterSourceHeatPump
        cln.Name = Name
        cln.GroupType = GroupType
        cln.HeatDutyField = HeatDutyField
        cln.CoolDutyField = CoolDutyField
        cln.HeatPowerField = HeatPowerField
        cln.CoolPowerField = CoolPowerField
        cln.StandbyPowerField = StandbyPowerField
        cln.HeatCoolDutyRatioField = HeatCoolDutyRatioField
        cln.TypeField = TypeField
        cln.CoolEnergyInputRatioField = CoolEnergyInputRatioField
        cln.HeatEnergyInputRatioField = HeatEnergyInputRatioField
        cln.CoolingSizeFractionField = CoolingSizeFractionField
        cln.HeatingSizeFractionField = HeatingSizeFractionField

        cln.GUID = GUID
        ' The dictionary lookup throws KeyNotFoundException if the original design condition is
        ' not a key. With a null dictionary the clone keeps Nothing.
        If Me.DesignCondition IsNot Nothing And dcs IsNot Nothing Then cln.DesignCondition = dcs(Me.DesignCondition)

        If Me.FuelSource IsNot Nothing And srcs IsNot Nothing Then
            cln.FuelSource = srcs(Me.FuelSource)
        End If
        Return cln
    End Function

    ''' <summary>
    ''' With bAdd True, obj must be a TPD.PlantRoom to which a heat pump is added. Otherwise obj
    ''' must be the TPD.HeatPump to update.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim cmp As TPD.HeatPump

        If bAdd Then
            cmp = CType(obj, TPD.PlantRoom).AddHeatPump
        Else
            cmp = CType(obj, TPD.HeatPump)
            Dim p As TPD.PlantRoom = cmp.GetPlantRoom
        End If

        cmp.Name = Name

        ' Only these three types are mapped; any other ASHPType leaves cmp.Type as the TPD object
        ' already had it.
        Select Case ASHPType
            Case tpdxEnums.ASHPType.MultiSplit
                cmp.Type = TPD.tpdHeatPumpType.MultiSplit
            Case tpdxEnums.ASHPType.SingleSplit
                cmp.Type = TPD.tpdHeatPumpType.SingleSplit
            Case tpdxEnums.ASHPType.VRF
                cmp.Type = TPD.tpdHeatPumpType.VRF
        End Select
        cmp.StandbyPower = StandbyPower

        ' The fuel source's TPDObject is passed as-is into slot 1, so that source needs its TPD
        ' object set before this pump is exported.
        If Me.FuelSource IsNot Nothing Then
            Dim x As FuelSource = Me.FuelSource
            cmp.SetFuelSource(1, x.TPDObject)
        End If

        ' Sized mode writes the ratios, size fractions and design condition but none of the fixed
        ' duties or powers. Fixed mode does the reverse and leaves the ratios and fractions as the
        ' TPD object had them.
        If Sized Then
            cmp.CoolingCapacity.Type = TPD.tpdSizedVariable.Sized
            cmp.HeatCoolDutyRatio = HeatCoolDutyRatioField
            cmp.CoolCapPowRatio = CoolEnergyInputRatioField
            cmp.HeatCapPowRatio = HeatEnergyInputRatioField
            cmp.CoolingCapacity.SizeFraction = CoolingSizeFractionField
            cmp.HeatSizeFraction = HeatingSizeFractionField
            ' The link goes through the design condition's TPDObject. With no design condition the
            ' capacity is still marked sized.
            If DesignCondition IsNot Nothing Then cmp.CoolingCapacity.AddDesignCondition(Me.DesignCondition.TPDObject)

        Else
            cmp.CoolingCapacity.Type = TPD.tpdSizedVariable.Fixed
            cmp.CoolingCapacity.Value = CoolDutyField
            cmp.CoolingPower.Value = CoolPowerField
            cmp.HeatingCapacity.Value = HeatDutyField
            cmp.HeatingPower.Value = HeatPowerField
        End If


        ' Written on every export, in both modes.
        cmp.DesignDeltaT = 11
        Me.GUID = cmp.GUID
        Me.TPDObject = cmp
        Return cmp
    End Function
    ''' <summary>
    ''' These methods exist so Serialise can pass them with AddressOf, which cannot take a property
    ''' setter.
    ''' </summary>
    Public Sub SetDesignCondition(y As DesignCondition)
        DesignConditionField = y
    End Sub
    Public Sub SetFuelSource(y As FuelSource)
        FuelSourceField = y
    End Sub
    ''' <summary>
    ''' Base data goes first, then each field under a fixed key. The two references are written
    ''' relative to the project's plant-room lists rather than as copies. The Set methods are passed
    ''' so the wrapper can assign the fields.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("HeatDuty", HeatDutyField)
        node.Serialise("CoolDuty", CoolDutyField)
        node.Serialise("HeatPower", HeatPowerField)
        node.Serialise("CoolPower", CoolPowerField)
        node.Serialise("StandbyPower", StandbyPowerField)
        node.Serialise("HeatCoolDutyRatio", HeatCoolDutyRatioField)
        node.Serialise("CoolEnergyInputRatio", CoolEnergyInputRatioField)
        node.Serialise("HeatEnergyInputRatio", HeatEnergyInputRatioField)
        node.Serialise("CoolingSizeFraction", CoolingSizeFractionField)
        node.Serialise("HeatingSizeFraction", HeatingSizeFractionField)
        node.Serialise("Type", TypeField)
        ' Requires tpdxGlobals.TheProject and its Plantroom to be set whenever this component is
        ' serialised.
        node.SerialiseIndex(Of DesignCondition)("DesignCondition", tpdxGlobals.TheProject.Plantroom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)
        node.SerialiseIndex(Of FuelSource)("FuelSource", tpdxGlobals.TheProject.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)

    End Sub

End Class
