' Models an air source heat pump as a plant component: it keeps duties, powers, fan load, ratios
' and fractions as doubles, shows them as strings in a property grid, and writes them into a TPD
' PlantRoom on export. Heating and cooling duty, heating and cooling power and fan load share a
' sentinel of -1 meaning "sized". If any one of them holds it, Sized is true and all five show the
' sized label. Export picks its sized or specified branch from that flag. Clone copies every field
' and remaps linked objects, and Serialise writes the fields and links to XML.
Imports System.IO
Imports TPD
Imports System.ComponentModel
Imports System.Windows.Forms.Design

Public Class compAirSourceHeatPump
    Inherits plantCompBase

    ' Recognised by the system
    Dim HeatDutyField As Double = 0.0
    Dim CoolDutyField As Double = 0.0
    Dim HeatPowerField As Double = 0.0
    Dim CoolPowerField As Double = 0.0
    Dim FanLoadField As Double = 0.0
    Dim StandbyPowerField As Double = 0.0
    ''' <summary>
    ''' Holds either a number or one of three sentinels: 0 means cooling only, -1000 means heating
    ''' only, and -2000 means not used.
    ''' </summary>
    Dim HeatCoolDutyRatioField As Double = 0.0
    Dim CoolEnergyInputRatioField As Double = 0.0
    Dim HeatEnergyInputRatioField As Double = 0.0
    Dim DutyFanLoadRatioField As Double = 0.0
    Dim CoolingSizeFractionField As Double = 0.0
    Dim HeatingSizeFractionField As Double = 0.0

    ''' <summary>
    ''' Stores the ASHPType enum as an integer, so it serialises and clones as a plain number.
    ''' </summary>
    Dim TypeField As Integer = 0


    ''' <summary>
    ''' Links to objects held by the plant room. Clone remaps them through dictionaries, and
    ''' Serialise stores them through SerialiseIndex.
    ''' </summary>
    Dim DesignConditionField As DesignCondition = Nothing
    Dim FuelSourceField As IFuelSource = Nothing


    Public Sub New(parent As BaseCircuit)
        MyBase.New(parent)
        Name = RM.GetString("LBL_AirSourceHeatPump")
        Init()
    End Sub

    ''' <summary>
    ''' The unit starts out sized because HeatDutyField is -1. The other four sized fields hold real
    ''' numbers, so they only need replacing if sizing is removed. The duty ratio starts as not
    ''' used.
    ''' </summary>
    Protected Overrides Sub Init()
        HeatDutyField = -1.0
        CoolDutyField = 10000.0
        HeatPowerField = 5000.0
        CoolPowerField = 5000.0
        FanLoadField = 0.0
        StandbyPowerField = 0
        TypeField = 0
        HeatCoolDutyRatioField = -2000
        CoolEnergyInputRatioField = 0.5
        HeatEnergyInputRatioField = 0.5
        DutyFanLoadRatioField = 0
        CoolingSizeFractionField = 1
        HeatingSizeFractionField = 1

    End Sub


    <Browsable(False)> _
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            ' Identifies this component as an ASHP to code that switches on ComponentType.
            Return tpdxEnums.ComponentType.ASHP
        End Get
    End Property


    <Browsable(False)> _
    Public Property DesignCondition As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(value As DesignCondition)
            DesignConditionField = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property FuelSource As IFuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As IFuelSource)
            FuelSourceField = value
        End Set
    End Property

    ''' <summary>
    ''' True when any one of the five fields is -1, not only when all of them are. So setting a
    ''' single row to the sized label makes every one of the five rows display as sized.
    ''' </summary>
    Public ReadOnly Property Sized As Boolean
        Get
            If HeatDutyField = -1 OrElse _
                CoolDutyField = -1 OrElse _
                HeatPowerField = -1 OrElse _
                CoolPowerField = -1 OrElse _
                FanLoadField = -1 Then Return True

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Replaces each remaining -1 with a fixed default so that Sized becomes false once a field
    ''' gets a value. For example, after Init the user types 7000 for cooling duty: CoolDuty becomes
    ''' 7000, RemoveSizing turns HeatDuty -1 into 5000, and Sized is false.
    ''' </summary>
    Private Sub RemoveSizing()

        If HeatDutyField = -1 Then HeatDutyField = 5000
        If CoolDutyField = -1 Then CoolDutyField = 5000
        If HeatPowerField = -1 Then HeatPowerField = 1000
        If CoolPowerField = -1 Then CoolPowerField = 1000
        If FanLoadField = -1 Then FanLoadField = 100

    End Sub

    <OurDisplayName("LBL_Type")> _
    Public Property ASHPType As tpdxEnums.ASHPType
        Get
            Return CType(TypeField, tpdxEnums.ASHPType)
        End Get
        Set(value As tpdxEnums.ASHPType)
            TypeField = CInt(value)
        End Set
    End Property

    ' Properties accessible to the user
    <OurDisplayName("LBL_HeatingDuty")> _
  <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property HeatingDuty() As String
        Get
            Dim s As String = ""
            ' A number is shown only when none of the five fields holds -1. Otherwise this row
            ' shows the sized label even if its own field has a value.
            If Sized Then
                s = RM.GetString("LBL_Sized")
            Else
                s = Converter.GetStringByValue(HeatDutyField, 51, 0, -1)
            End If

            Return s
        End Get
        Set(ByVal Value As String)
            ' The sized label sets the sentinel, the value label restores a default of 5000, and
            ' anything else is parsed by Converter. Both non-sized paths call RemoveSizing so that
            ' the other fields leave the sized state too.
            If Value = RM.GetString("LBL_Sized") Then
                HeatDutyField = -1.0
            ElseIf Value = RM.GetString("LBL_Value") Then
                HeatDutyField = 5000
                RemoveSizing()
            Else
                HeatDutyField = Converter.GetValueByString(Value, 51, -1, 0)
                RemoveSizing()

            End If
            ' The grid is refreshed because this change can flip Sized, which alters what the
            ' other four sized rows display.
            If tpdxGlobals.ActiveGrid IsNot Nothing Then tpdxGlobals.ActiveGrid.Refresh()
        End Set
    End Property

    <OurDisplayName("LBL_HeatingCoolingDutyRatio")> _
  <Editor(GetType(HeatPumpRatioCombo), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property HeatCoolDutyRatio() As String
        Get
            ' Sentinels are tested before formatting, so the three special values are never shown
            ' as numbers.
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
                    HeatCoolDutyRatioField = 0.0
                Case RM.GetString("LBL_HeatingOnly")
                    HeatCoolDutyRatioField = -1000.0
                Case RM.GetString("LBL_NotUsed")
                    HeatCoolDutyRatioField = -2000.0
                Case Else
                    ' A parsed value of zero or below is replaced by 1, so a typed number can
                    ' never land on a sentinel. For example, typing 0 or -3 stores 1.
                    HeatCoolDutyRatioField = Converter.GetValueByString(Value, 0, -1, 0)
                    If HeatCoolDutyRatioField <= 0 Then HeatCoolDutyRatioField = 1 ' if no valid value is entered, 1 is set for it
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Plain double with no range check. Export sends it only in the sized branch.
    ''' </summary>
    <OurDisplayName("LBL_CoolingEnergyInputRatio")> _
    Public Property CoolInputRatio() As Double
        Get
            Return CoolEnergyInputRatioField
        End Get
        Set(ByVal Value As Double)
            CoolEnergyInputRatioField = Value
        End Set
    End Property

    <OurDisplayName("LBL_HeatingEnergyInputRatio")> _
    Public Property HeatInputRatio() As Double
        Get
            Return HeatEnergyInputRatioField
        End Get
        Set(ByVal Value As Double)
            HeatEnergyInputRatioField = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain double with no range check. Export copies it to MaxDemFanRatio only when the unit is
    ''' sized.
    ''' </summary>
    <OurDisplayName("LBL_DutyFanLoadRatio")> _
    Public Property DutyFanLoadRatio() As Double
        Get
            Return DutyFanLoadRatioField
        End Get
        Set(ByVal Value As Double)
            DutyFanLoadRatioField = Value
        End Set
    End Property

    ''' <summary>
    ''' Export copies this to the cooling capacity's SizeFraction, and only when the unit is sized.
    ''' </summary>
    <OurDisplayName("LBL_CoolingSizeFraction")> _
    Public Property CoolingSizeFraction() As Double
        Get
            Return CoolingSizeFractionField
        End Get
        Set(ByVal Value As Double)
            CoolingSizeFractionField = Value
        End Set
    End Property


    ''' <summary>
    ''' Export copies this to HeatSizeFraction, and only when the unit is sized.
    ''' </summary>
    <OurDisplayName("LBL_HeatingSizeFraction")> _
    Public Property HeatingSizeFraction() As Double
        Get
            Return HeatingSizeFractionField
        End Get
        Set(ByVal Value As Double)
            HeatingSizeFractionField = Value
        End Set
    End Property


    ''' <summary>
    ''' Raw value used by Export. It is hidden from the grid, which edits it through StandbyPowerEx.
    ''' </summary>
    <Browsable(False)> _
    Public Property StandbyPower As Double
        Get
            Return StandbyPowerField
        End Get
        Set(ByVal Value As Double)
            StandbyPowerField = Value
        End Set
    End Property

    ''' <summary>
    ''' String form using the same Converter conversion as the duties. No sized sentinel applies to
    ''' this row.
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
            Dim s As String = ""
            If Sized Then
                s = RM.GetString("LBL_Sized")
            Else
                s = Converter.GetStringByValue(CoolDutyField, 51, 0, -1)
            End If

            Return s
        End Get
        Set(ByVal Value As String)
            ' Same three-way handling as HeatingDuty, with the value label restoring 5000.
            If Value = RM.GetString("LBL_Sized") Then
                CoolDutyField = -1.0
            ElseIf Value = RM.GetString("LBL_Value") Then
                CoolDutyField = 5000
                RemoveSizing()
            Else
                CoolDutyField = Converter.GetValueByString(Value, 51, -1, 0)
                RemoveSizing()

            End If
            If tpdxGlobals.ActiveGrid IsNot Nothing Then tpdxGlobals.ActiveGrid.Refresh()
        End Set
    End Property

    <OurDisplayName("LBL_HeatingPower")> _
  <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property HeatingPower() As String
        Get
            Dim s As String = ""
            If Sized Then
                s = RM.GetString("LBL_Sized")
            Else
                s = Converter.GetStringByValue(HeatPowerField, 51, 0, -1)
            End If

            Return s
        End Get
        Set(ByVal Value As String)
            ' Same three-way handling as HeatingDuty, with the value label restoring 1000.
            If Value = RM.GetString("LBL_Sized") Then
                HeatPowerField = -1.0
            ElseIf Value = RM.GetString("LBL_Value") Then
                HeatPowerField = 1000
                RemoveSizing()
            Else
                HeatPowerField = Converter.GetValueByString(Value, 51, -1, 0)
                RemoveSizing()

            End If
            If tpdxGlobals.ActiveGrid IsNot Nothing Then tpdxGlobals.ActiveGrid.Refresh()
        End Set
    End Property

    <OurDisplayName("LBL_CoolingPower")> _
  <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property CoolingPower() As String
        Get
            Dim s As String = ""
            If Sized Then
                s = RM.GetString("LBL_Sized")
            Else
                s = Converter.GetStringByValue(CoolPowerField, 51, 0, -1)
            End If

            Return s
        End Get
        Set(ByVal Value As String)
            ' Same three-way handling as HeatingDuty, with the value label restoring 1000.
            If Value = RM.GetString("LBL_Sized") Then
                CoolPowerField = -1.0
            ElseIf Value = RM.GetString("LBL_Value") Then
                CoolPowerField = 1000
                RemoveSizing()
            Else
                CoolPowerField = Converter.GetValueByString(Value, 51, -1, 0)
                RemoveSizing()

            End If
            If tpdxGlobals.ActiveGrid IsNot Nothing Then tpdxGlobals.ActiveGrid.Refresh()
        End Set
    End Property


    <OurDisplayName("LBL_FanLoad")> _
    <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property FanLoad() As String
        Get
            Dim s As String = ""
            If Sized Then
                s = RM.GetString("LBL_Sized")
            Else
                s = Converter.GetStringByValue(FanLoadField, 51, 0, -1)
            End If

            Return s
        End Get
        Set(ByVal Value As String)
            ' Same three-way handling as HeatingDuty, with the value label restoring 100.
            If Value = RM.GetString("LBL_Sized") Then
                FanLoadField = -1.0
            ElseIf Value = RM.GetString("LBL_Value") Then
                FanLoadField = 100
                RemoveSizing()
            Else
                FanLoadField = Converter.GetValueByString(Value, 51, -1, 0)
                RemoveSizing()

            End If
            If tpdxGlobals.ActiveGrid IsNot Nothing Then tpdxGlobals.ActiveGrid.Refresh()
        End Set
    End Property

    ' Override the Clone to copy any other properties to our Clone
    Public Overrides Function Clone(parent As BaseCircuit, srcs As Dictionary(Of IFuelSource, IFuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        ' The constructor runs Init, so each default it sets is overwritten below with this
        ' instance's value.
        Dim cmp As New compAirSourceHeatPump(parent)
        cmp.Name = Me.Name
        cmp.GroupType = Me.GroupType
        cmp.HeatDutyField = HeatDutyField
        cmp.CoolDutyField = CoolDutyField
        cmp.HeatPowerField = HeatPowerField
        cmp.CoolPowerField = CoolPowerField
        cmp.FanLoadField = FanLoadField
        cmp.StandbyPowerField = StandbyPowerField
        cmp.TypeField = TypeField
        cmp.HeatCoolDutyRatioField = HeatCoolDutyRatioField
        cmp.CoolEnergyInputRatioField = CoolEnergyInputRatioField
        cmp.HeatEnergyInputRatioField = HeatEnergyInputRatioField
        cmp.DutyFanLoadRatioField = DutyFanLoadRatioField
        cmp.CoolingSizeFractionField = CoolingSizeFractionField
        cmp.HeatingSizeFractionField = HeatingSizeFractionField
        ' The GUID is copied, so the clone keeps the same identity until an Export assigns a new
        ' one.
        cmp.GUID = Me.GUID
        ' Linked objects are looked up in maps from originals to copies. The Dictionary indexer
        ' throws if an original is not a key. When a map is Nothing, the clone's link stays
        ' Nothing.
        If DesignCondition IsNot Nothing AndAlso dcs IsNot Nothing Then cmp.DesignCondition = dcs(DesignCondition)
        If FuelSource IsNot Nothing AndAlso srcs IsNot Nothing Then cmp.FuelSource = srcs(FuelSource)

        Return cmp
    End Function

    ' Export at least the basic component to TPD
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim ashp As AirSourceHeatPump
        ' Get the AirSourceHeatPump from the PlantRoom and set its properties
        ' or just get the existing one

        If bAdd Then
            ashp = CType(obj, TPD.PlantRoom).AddAirSourceHeatPump()
        Else
            ashp = CType(obj, AirSourceHeatPump)
            Dim p As TPD.PlantRoom = ashp.GetPlantRoom()
        End If

        ashp.Name = Name
        ' An ASHPType outside these three cases leaves the TPD object's type as it was.
        Select Case ASHPType
            Case tpdxEnums.ASHPType.MultiSplit
                ashp.Type = tpdHeatPumpType.tpdHTMultiSplit
            Case tpdxEnums.ASHPType.SingleSplit
                ashp.Type = tpdHeatPumpType.tpdHTSingleSplit
            Case tpdxEnums.ASHPType.VRF
                ashp.Type = tpdHeatPumpType.tpdHTVRF
        End Select


        ashp.StandbyPower = StandbyPower

        ' A fuel source is set only when one is linked. Otherwise the TPD object keeps whatever it
        ' already had.
        If FuelSource IsNot Nothing Then ashp.SetFuelSource(1, FuelSource.TPDObject)


        ' The sized branch sends the ratios, fractions and optional design condition, and no fixed
        ' values. The specified branch sends the five values and none of the ratios or fractions.
        If Sized Then
            ashp.CoolingCapacity.Type = tpdSizedVariable.tpdSVSized
            ashp.HeatCoolDutyRatio = HeatCoolDutyRatioField
            ashp.CoolCapPowRatio = CoolEnergyInputRatioField
            ashp.HeatCapPowRatio = HeatEnergyInputRatioField
            ashp.MaxDemFanRatio = DutyFanLoadRatioField
            ashp.CoolingCapacity.SizeFraction = CoolingSizeFractionField
            ashp.HeatSizeFraction = HeatingSizeFractionField
            If DesignCondition IsNot Nothing Then
                ' The linked condition's TPDObject must be a DesignConditionLoad, or CType throws.
                ashp.CoolingCapacity.AddDesignCondition(CType(DesignCondition.TPDObject, DesignConditionLoad))
            End If
        Else

            ashp.CoolingCapacity.Type = tpdSizedVariable.tpdSVSpecified
            ashp.CoolingCapacity.Value = CoolDutyField
            ashp.CoolingPower.Value = CoolPowerField
            ashp.HeatingCapacity.Value = HeatDutyField
            ashp.HeatingPower.Value = HeatPowerField
            ashp.CondenserFanLoad.Value = FanLoadField


        End If

        ' The GUID and object are taken back from TPD so later exports and lookups refer to the
        ' exported object.
        GUID = ashp.GUID
        TPDObject = ashp

        Return ashp
    End Function

    ''' <summary>
    ''' Handed to SerialiseIndex as the callback for the design condition link. It assigns the field
    ''' directly.
    ''' </summary>
    Public Sub SetDesignCondition(ByVal y As DesignCondition)
        DesignConditionField = y
    End Sub

    ''' <summary>
    ''' Handed to SerialiseIndex as the callback for the fuel source link. It assigns the field
    ''' directly.
    ''' </summary>
    Public Sub SetFuelSource(ByVal y As IFuelSource)
        FuelSourceField = y
    End Sub

    ' Serialise these to an XML file or copy to the Clipboard
    Public Overloads Overrides Sub Serialise(node As XmlWrapper)
        ' Make sure you call the base class Serialise
        MyBase.Serialise(node)

        ' You choose the name of the tag for each variable
        ' but you should try to use the property name, e.g., this is for the HeatingDuty property 
        node.Serialise("HeatDuty", HeatDutyField)
        ' Sized fields are written raw, so -1 survives a save and the unit stays sized.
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
        ' The ASHPType is saved as its integer value.
        node.Serialise("Type", TypeField)
        ' Links go through SerialiseIndex with the plant room's collection and a setter callback.
        ' ParentCircuit and its PlantRoom must therefore be set before this runs.
        node.SerialiseIndex("DesignCondition", ParentCircuit.PlantRoom.DesignConditions, DesignConditionField, AddressOf Me.SetDesignCondition)

        node.SerialiseIndex("FuelSource", ParentCircuit.PlantRoom.FuelSources, FuelSourceField, AddressOf Me.SetFuelSource)
    End Sub

    ''' <summary>
    ''' These raw accessors bypass parsing, RemoveSizing and the grid refresh. Passing -1 to a
    ''' setter marks that field as sized and makes Sized true for the whole unit.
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

    ''' <summary>
    ''' Returns the raw ratio, including the sentinels 0, -1000 and -2000.
    ''' </summary>
    Public Function GetHeatCoolDutyRatio() As Double
        Return HeatCoolDutyRatioField
    End Function

    ''' <summary>
    ''' Unlike the HeatCoolDutyRatio setter, this does not replace zero or negative values with 1,
    ''' so any number, including a sentinel, is stored as given.
    ''' </summary>
    Public Sub SetHeatCoolDutyRatio(v As Double)
        HeatCoolDutyRatioField = v
    End Sub

End Class
