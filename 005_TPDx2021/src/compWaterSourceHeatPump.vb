' Models a water-source heat pump plant component. Its heating and cooling duties and powers are
' either user values or left for autosizing, and -1 in any of the four fields marks the sized
' state. The string properties shown in the grid read and write these fields through Converter and
' localized labels. Entering a number calls RemoveSizing, which replaces every remaining -1 with a
' default. Clone copies the fields and remaps the design condition and fuel source through the
' supplied dictionaries. Export writes either an autosized or a user-valued TPD heat pump, and
' Serialise stores the fields plus the linked design condition and fuel source.
Imports EDSL.Controls
Imports System.ComponentModel
Imports TPDx2021.tpdxEnums

Public Class compWaterSourceHeatPump
	Inherits plantCompBase

#Region "Construction"
    ''' <summary>
    ''' Sets the localized name and then calls Init. Since Init sets HeatDutyField to -1, a new heat
    ''' pump reports Sized as True.
    ''' </summary>
    Public Sub New(parent As BaseCircuit)
        MyBase.New(parent)
        Me.Name = RM.GetString("LBL_WaterSourceHeatPump")
        Init()
    End Sub

    Protected Overrides Sub Init()
        ' The -1 puts the component in the sized state from the start. The other duty and power
        ' defaults are kept and appear in the grid once the -1 is cleared.
        HeatDutyField = -1
        CoolDutyField = 10000
        HeatPowerField = 5000
        CoolPowerField = 5000
        StandbyPowerField = 0
        TypeField = 0
        ' -2000 is the marker that HeatCoolDutyRatio displays with the LBL_NotUsed label.
        HeatCoolDutyRatioField = -2000 'Not Used
        CoolEnergyInputRatioField = 0.5
        HeatEnergyInputRatioField = 0.5
        CoolingSizeFractionField = 1
        HeatingSizeFractionField = 1
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.WSHP
        End Get
    End Property

#End Region

#Region "Public Classes"

    ''' <summary>
    ''' Hidden from the grid. It is set directly, through SetDesignCondition, or by Clone's
    ''' remapping, and Export attaches it only in the sized branch.
    ''' </summary>
    <Browsable(False)>
    Public Property DesignCondition() As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(ByVal Value As DesignCondition)
            DesignConditionField = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid. When it is not Nothing, Export attaches its TPD object to the heat
    ''' pump as fuel source 1.
    ''' </summary>
    <Browsable(False)>
    Public Property FuelSource() As IFuelSource
        Get
            Return FuelSourceField
        End Get
        Set(ByVal Value As IFuelSource)
            FuelSourceField = Value
        End Set
    End Property

    ''' <summary>
    ''' True when any one of the four duty and power fields holds -1, so a single sized field makes
    ''' all four grid properties show the Sized label. For example, HeatDuty -1 with CoolDuty 10000
    ''' gives True, and CoolingDuty then displays Sized instead of 10000.
    ''' </summary>
    Public ReadOnly Property Sized() As Boolean
        Get
            If (Me.HeatDutyField = -1) OrElse (Me.CoolDutyField = -1) OrElse (Me.HeatPowerField = -1) OrElse (Me.CoolPowerField = -1) Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property
    Private Sub RemoveSizing()
        ' This sub should deal with the problem that the user sets a value in a variable field
        ' when all other fields are sized. The program crashed because the other fields remain
        ' sized.
        ' Solve the problem by setting all other sized fields to an unsized value.
        ' This function is called whenever an unsized valued is entered.

        If Me.HeatDutyField = -1 Then Me.HeatDutyField = 5000
        ' Duties fall back to 5000 and powers to 1000, and values that are not -1 are left alone.
        ' After this runs, Sized is False until a setter writes -1 again.
        If Me.CoolDutyField = -1 Then Me.CoolDutyField = 5000
        If Me.HeatPowerField = -1 Then Me.HeatPowerField = 1000
        If Me.CoolPowerField = -1 Then Me.CoolPowerField = 1000

    End Sub


    ''' <summary>
    ''' Stored as an Integer and cast on the way in and out. Export maps only MultiSplit,
    ''' SingleSplit and VRF onto TPD types; any other value leaves the TPD heat pump's type as it
    ''' was.
    ''' </summary>
    <OurDisplayName("LBL_Type")> _
    Public Property ASHPType() As ASHPType
        Get
            Return TypeField
        End Get
        Set(ByVal Value As ASHPType)
            TypeField = Value
        End Set
    End Property

    <OurDisplayName("LBL_HeatingDuty")> _
    <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property HeatingDuty() As String
        Get
            Dim str As String = ""

            ' Checks Sized rather than this field alone, so the label appears whenever any of the
            ' four fields is -1.
            If Me.Sized = True Then
                str = RM.GetString("LBL_Sized")
            Else
                str = Converter.GetStringByValue(Me.HeatDutyField, 51, 0, -1)
            End If

            Return str
        End Get
        Set(ByVal Value As String)

            ' Accepts three kinds of input. The Sized label sets only this field to -1. The Value
            ' label restores 5000. Other text is parsed with code 51. The last two call
            ' RemoveSizing.
            If Value = RM.GetString("LBL_Sized") Then
                Me.HeatDutyField = -1

            ElseIf Value = RM.GetString("LBL_Value") Then
                Me.HeatDutyField = 5000
                RemoveSizing()

            Else
                Me.HeatDutyField = Converter.GetValueByString(Value, 51, -1, 0)
                ' It is not sized, so now all other sized fields must be given a value.
                RemoveSizing()

            End If

            ' Redraws the grid so the other three duty and power rows pick up the changed Sized
            ' state.
            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
        End Set
    End Property

    <OurDisplayName("LBL_HeatingCoolingDutyRatio")> _
    <Editor(GetType(HeatPumpRatioCombo), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property HeatCoolDutyRatio() As String
        Get
            ' Three markers share the field with real ratios: 0 means cooling only, -1000 heating
            ' only and -2000 not used. Any other value is shown through Converter with code 0.
            Select Case HeatCoolDutyRatioField
                Case 0
                    Return RM.GetString("LBL_CoolingOnly")
                Case -1000
                    Return RM.GetString("LBL_HeatingOnly")
                Case -2000
                    Return RM.GetString("LBL_NotUsed")

                Case Else
                    Return Converter.GetStringByValue(HeatCoolDutyRatioField, 0, 0, -1)
            End Select
        End Get
        Set(ByVal Value As String)
            Select Case Value
                Case RM.GetString("LBL_CoolingOnly")
                    HeatCoolDutyRatioField = 0
                    Return
                Case RM.GetString("LBL_HeatingOnly")
                    HeatCoolDutyRatioField = -1000
                    Return
                Case RM.GetString("LBL_NotUsed")
                    HeatCoolDutyRatioField = -2000
                    Return
            End Select

            ' Text that matches no label is parsed, and a result of zero or below is forced to 1,
            ' so a typed number can never land on one of the three markers. For example, entering
            ' -5 stores 1.
            HeatCoolDutyRatioField = Converter.GetValueByString(Value, 0, -1, 0)
            If HeatCoolDutyRatioField <= 0 Then
                HeatCoolDutyRatioField = 1
            End If
        End Set
    End Property

    <OurDisplayName("LBL_CoolingEnergyInputRatio")>
    Public Property CoolInputRatio() As Double
        Get
            Return CoolEnergyInputRatioField
        End Get
        Set(ByVal Value As Double)
            CoolEnergyInputRatioField = Value
        End Set
    End Property

    <OurDisplayName("LBL_HeatingEnergyInputRatio")>
    Public Property HeatInputRatio() As Double
        Get
            Return HeatEnergyInputRatioField
        End Get
        Set(ByVal Value As Double)
            HeatEnergyInputRatioField = Value
        End Set
    End Property
    <OurDisplayName("LBL_CoolingSizeFraction")>
    Public Property CoolingSizeFraction() As Double
        Get
            Return CoolingSizeFractionField
        End Get
        Set(ByVal Value As Double)
            CoolingSizeFractionField = Value
        End Set
    End Property
    <OurDisplayName("LBL_HeatingSizeFraction")>
    Public Property HeatingSizeFraction() As Double
        Get
            Return HeatingSizeFractionField
        End Get
        Set(ByVal Value As Double)
            HeatingSizeFractionField = Value
        End Set
    End Property

    <Browsable(False)>
    Public Property StandbyPower() As Double
        Get
            Return StandbyPowerField
        End Get
        Set(ByVal Value As Double)
            StandbyPowerField = Value
        End Set
    End Property
    ''' <summary>
    ''' Grid counterpart of the hidden StandbyPower, using the same code 51 as the duties and powers
    ''' in both directions.
    ''' </summary>
    <OurDisplayName("LBL_StandbyPower")> _
    Public Property StandbyPowerEx() As String
        Get
            Return Converter.GetStringByValue(StandbyPowerField, 51, 0, -1)
        End Get
        Set(ByVal Value As String)
            StandbyPowerField = Converter.GetValueByString(Value, 51, -1, 0)
        End Set
    End Property

    <OurDisplayName("LBL_CoolingDuty")> _
    <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property CoolingDuty() As String
        Get
            Dim str As String = ""

            If Me.Sized = True Then
                str = RM.GetString("LBL_Sized")
            Else
                str = Converter.GetStringByValue(Me.CoolDutyField, 51, 0, -1)
            End If

            Return str
        End Get
        Set(ByVal Value As String)
            If Value = RM.GetString("LBL_Sized") Then
                Me.CoolDutyField = -1

            ElseIf Value = RM.GetString("LBL_Value") Then
                Me.CoolDutyField = 5000
                RemoveSizing()

            Else
                ' Example: from the initial state, typing a cooling duty stores the parsed value
                ' here, and RemoveSizing turns HeatDutyField's -1 into 5000, so Sized becomes
                ' False and all four rows show numbers.
                Me.CoolDutyField = Converter.GetValueByString(Value, 51, -1, 0)
                ' It is not sized, so now all other sized fields must be given a value.
                RemoveSizing()

            End If

            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
        End Set
    End Property

    <OurDisplayName("LBL_HeatingPower")> _
    <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property HeatingPower() As String
        Get
            Dim str As String = ""

            If Me.Sized = True Then
                str = RM.GetString("LBL_Sized")
            Else
                str = Converter.GetStringByValue(Me.HeatPowerField, 51, 0, -1)
            End If

            Return str
        End Get
        Set(ByVal Value As String)
            If Value = RM.GetString("LBL_Sized") Then
                Me.HeatPowerField = -1

            ElseIf Value = RM.GetString("LBL_Value") Then
                ' The Value label restores 1000 for powers against 5000 for duties, matching the
                ' defaults RemoveSizing uses.
                Me.HeatPowerField = 1000
                RemoveSizing()

            Else
                Me.HeatPowerField = Converter.GetValueByString(Value, 51, -1, 0)
                ' It is not sized, so now all other sized fields must be given a value.
                RemoveSizing()
            End If

            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
        End Set
    End Property


    <OurDisplayName("LBL_CoolingPower")> _
    <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property CoolingPower() As String
        Get
            Dim str As String = ""

            If Me.Sized = True Then
                str = RM.GetString("LBL_Sized")
            Else
                str = Converter.GetStringByValue(Me.CoolPowerField, 51, 0, -1)
            End If

            Return str

        End Get
        Set(ByVal Value As String)
            If Value = RM.GetString("LBL_Sized") Then
                Me.CoolPowerField = -1

            ElseIf Value = RM.GetString("LBL_Value") Then
                Me.CoolPowerField = 1000
                RemoveSizing()

            Else
                Me.CoolPowerField = Converter.GetValueByString(Value, 51, -1, 0)
                ' It is not sized, so now all other sized fields must be given a value.
                RemoveSizing()

            End If

            If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
        End Set
    End Property



    ''' <summary>
    ''' Builds a new component under parent and copies the private fields directly, bypassing the
    ''' string setters and RemoveSizing, so a sized state is copied exactly and the GUID is carried
    ''' over. The design condition and fuel source are replaced by their counterparts in dcs and
    ''' srcs. The dictionary indexer throws KeyNotFoundException if the original is not a key, and
    ''' the link stays Nothing when a map is Nothing.
    ''' </summary>
    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As System.Collections.Generic.Dictionary(Of IFuelSource, IFuelSource), ByVal dcs As System.Collections.Generic.Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Dim ncomp As New compWaterSourceHeatPump(parent)
        ncomp.Name = Me.Name
        ncomp.GroupType = Me.GroupType
        ncomp.HeatDutyField = Me.HeatDutyField
        ncomp.CoolDutyField = Me.CoolDutyField
        ncomp.HeatPowerField = Me.HeatPowerField
        ncomp.CoolPowerField = Me.CoolPowerField
        ncomp.HeatCoolDutyRatioField = Me.HeatCoolDutyRatioField
        ncomp.StandbyPowerField = Me.StandbyPowerField
        ncomp.TypeField = Me.TypeField
        ncomp.CoolEnergyInputRatioField = Me.CoolEnergyInputRatioField
        ncomp.HeatEnergyInputRatioField = Me.HeatEnergyInputRatioField
        ncomp.CoolingSizeFractionField = Me.CoolingSizeFractionField
        ncomp.HeatingSizeFractionField = Me.HeatingSizeFractionField
        ncomp.GUID = GUID
        If Me.DesignCondition IsNot Nothing AndAlso dcs IsNot Nothing Then
            ncomp.DesignCondition = dcs(Me.DesignCondition)
        End If

        If Me.FuelSource IsNot Nothing AndAlso srcs IsNot Nothing Then
            ncomp.FuelSource = srcs(Me.FuelSource)
        End If

        Return ncomp
    End Function




#End Region

#Region "TPD Methods"


    ''' <summary>
    ''' With bAdd true, obj must be a TPD.PlantRoom, and a heat pump is added to it. Otherwise obj
    ''' must already be a TPD.HeatPump. Name, type, standby power and fuel source are written in
    ''' both cases, then one of two branches is chosen by Sized.
    ''' </summary>
    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object

        Dim hp As TPD.HeatPump
        Dim j As TPD.PlantRoom
        If bAdd = True Then
            hp = CType(obj, TPD.PlantRoom).AddHeatPump()
        Else
            hp = CType(obj, TPD.HeatPump)
            j = CType(hp.GetPlantRoom, TPD.PlantRoom)

        End If

        hp.Name = Me.Name
        Select Case ASHPType
            Case tpdxEnums.ASHPType.MultiSplit
                CType(hp, TPD.IHeatPump).Type = TPD.tpdHeatPumpType.Multisplit

            Case tpdxEnums.ASHPType.SingleSplit
                CType(hp, TPD.IHeatPump).Type = TPD.tpdHeatPumpType.Singlesplit

            Case tpdxEnums.ASHPType.VRF
                CType(hp, TPD.IHeatPump).Type = TPD.tpdHeatPumpType.VRF

        End Select

        CType(hp, TPD.IHeatPump).StandbyPower = Me.StandbyPower

        If FuelSource IsNot Nothing Then
            hp.SetFuelSource(1, FuelSource.TPDObject)
        End If

        ' The sized branch autosizes cooling capacity and sends the ratios and size fractions,
        ' attaching the design condition when present, but does not write the four duty and power
        ' fields. The user-value branch writes those four and leaves the ratios and fractions
        ' untouched.
        If (Sized = True) Then
            CType(hp, TPD.IHeatPump).CoolingCapacity.Type = TPD.tpdSizedVariable.tpdSizedAutosized
            CType(hp, TPD.IHeatPump).HeatCoolDutyRatio = Me.HeatCoolDutyRatioField
            CType(hp, TPD.IHeatPump).CoolCapPowRatio = Me.CoolEnergyInputRatioField
            CType(hp, TPD.IHeatPump).HeatCapPowRatio = Me.HeatEnergyInputRatioField
            CType(hp, TPD.IHeatPump).CoolingCapacity.SizeFraction = Me.CoolingSizeFractionField
            CType(hp, TPD.IHeatPump).HeatSizeFraction = Me.HeatingSizeFractionField
            If Me.DesignCondition IsNot Nothing Then
                CType(hp, TPD.IHeatPump).CoolingCapacity.AddDesignCondition(DesignCondition.TPDObject)
            End If
        Else ' Cool Duty Field

            CType(hp, TPD.IHeatPump).CoolingCapacity.Type = TPD.tpdSizedVariable.tpdSizedUserValue
            CType(hp, TPD.IHeatPump).CoolingCapacity.Value = Me.CoolDutyField
            CType(hp, TPD.IHeatPump).CoolingPower.Value = Me.CoolPowerField
            CType(hp, TPD.IHeatPump).HeatingCapacity.Value = Me.HeatDutyField
            CType(hp, TPD.IHeatPump).HeatingPower.Value = Me.HeatPowerField

        End If

        ' Written in both branches, after the sizing choice.
        CType(hp, TPD.IHeatPump).DesignDeltaT = 11

        ' The TPD heat pump's GUID replaces this component's own, and the TPD object is kept on
        ' the component.
        Me.GUID = hp.GUID
        TPDObject = hp

        Return hp

    End Function

    ''' <summary>
    ''' Plain setter, handed to Serialise as the write-back callback for the design condition link.
    ''' </summary>
    Public Sub SetDesignCondition(ByVal y As DesignCondition)
        DesignConditionField = y
    End Sub

    Public Sub SetFuelSource(ByVal y As IFuelSource)
        FuelSourceField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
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

        ' Links are not written as objects. The wrapper receives the plant room's collection, the
        ' current reference and a setter callback, so ParentCircuit and its PlantRoom must be set
        ' before Serialise runs.
        node.SerialiseIndex(Of DesignCondition)("DesignCondition", ParentCircuit.PlantRoom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)
        node.SerialiseIndex(Of IFuelSource)("FuelSource", ParentCircuit.PlantRoom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
    End Sub


#End Region


#Region "Scripting Methods"

    ''' <summary>
    ''' The scripting accessors read and write the raw fields with no conversion and no
    ''' RemoveSizing, so a script can set -1 to mark a value as sized or leave other fields sized.
    ''' </summary>
    Public Function GetCoolingDuty() As Double
        Return CoolDutyField
    End Function
    Public Sub SetCoolingDuty(v As Double)
        CoolDutyField = v
    End Sub

    Public Function GetHeatingDuty() As Double
        Return HeatDutyField
    End Function
    Public Sub SetHeatingDuty(v As Double)
        HeatDutyField = v
    End Sub

    Public Function GetCoolingPower() As Double
        Return CoolPowerField
    End Function
    Public Sub SetCoolingPower(v As Double)
        CoolPowerField = v
    End Sub

    Public Function GetHeatingPower() As Double
        Return HeatPowerField
    End Function
    Public Sub SetHeatingPower(v As Double)
        HeatPowerField = v
    End Sub

    Public Function GetHeatCoolDutyRatio() As Double
        Return HeatCoolDutyRatioField
    End Function
    ''' <summary>
    ''' No marker or range handling here, unlike the HeatCoolDutyRatio setter, so a script passing 0
    ''' selects cooling only.
    ''' </summary>
    Public Sub SetHeatCoolDutyRatio(v As Double)
        HeatCoolDutyRatioField = v
    End Sub
#End Region

    ''' <summary>
    ''' The zero initializers are replaced by Init in the constructor. In the four duty and power
    ''' fields, -1 is the sized marker.
    ''' </summary>
    Private HeatDutyField As Double = 0
    Private CoolDutyField As Double = 0
    Private HeatPowerField As Double = 0
    Private CoolPowerField As Double = 0
    Private StandbyPowerField As Double = 0
    Private HeatCoolDutyRatioField As Double = 0

    Private CoolEnergyInputRatioField As Double = 0
    Private HeatEnergyInputRatioField As Double = 0
    Private CoolingSizeFractionField As Double = 0
    Private HeatingSizeFractionField As Double = 0
    ''' <summary>
    ''' Holds an ASHPType value as an Integer; the ASHPType property casts it.
    ''' </summary>
    Private TypeField As Integer = 0
    Private DesignConditionField As DesignCondition = Nothing
    Private FuelSourceField As TPDx2021.IFuelSource = Nothing


End Class
