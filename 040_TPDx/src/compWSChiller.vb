' Models a water source chiller as a plant room component, plus a small wrapper that hands its
' efficiency curve to a property-grid editor. Settings live in private fields that attributes show
' or hide in the grid, and Duty and MotorEfficiencyConv convert between stored numbers and display
' text. Clone deep-copies the curve and remaps the fuel source and design condition to already
' cloned objects. Export writes names, design values, duty, the curve as a load-based modifier
' table and the fuel source into a TPD plant room. Serialise stores the fields after the base
' component's data, passing the two object references to SerialiseIndex.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports EDSL.Controls

''' <summary>
''' The left and right pairs of design delta T and pressure drop are exported to the TPD chiller's
''' first and second design values respectively.
''' </summary>
Public Class compWSChiller
    Inherits compBase

    Private SupplyTempResetField As Boolean = False
    Private SetpointField As Double = 10
    ''' <summary>
    ''' A value of -1 marks a sized duty; any other value is a fixed duty.
    ''' </summary>
    Private DutyField As Double = -1
    Private CapacityLeftField As Double = 0
    Private CapacityRightField As Double = 0
    Private DesignDeltaTLeftField As Double = 6
    Private DesignDeltaTRightField As Double = 6
    Private FuelSourceField As FuelSource
    Private PressureDropLeftField As Double = 25
    Private PressureDropRightField As Double = 25
    ''' <summary>
    ''' The efficiency curve holds points of load (X) against efficiency (Y), which Export writes as
    ''' a load-domain modifier table.
    ''' </summary>
    Private ProfileField As New System.Collections.Generic.List(Of COPPoint)()
    Private DesignConditionField As DesignCondition = Nothing
    Private MotorEfficiencyField As Double = 85

    <Browsable(False)>
    Public Property DesignCondition As DesignCondition
        Get
            Return Me.DesignConditionField
        End Get
        Set(value As DesignCondition)
            Me.DesignConditionField = value
        End Set
    End Property

    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()
        Name = rm.GetString("LBL_WaterSourceChiller") 'MAGIC_STRING'
        ' A new chiller starts with a flat efficiency of 2 from X 0 to X 100.
        EfficiencyProfile.Add(New COPPoint(0, 2))
        EfficiencyProfile.Add(New COPPoint(100, 2))
        Init()
    End Sub

    Protected Overrides Sub Init()
    End Sub

    Public Overrides Sub InitSpecial(type As InitType)
    End Sub

    <OurDisplayName("LBL_ChillerProfile")>
    <Editor(GetType(ChillerEditor), GetType(Drawing.Design.UITypeEditor))>
    Public ReadOnly Property Profiles As WSChillerProfilesObject
        Get
            ' The wrapper holds the same list instance, not a copy, so the chiller editor changes
            ' EfficiencyProfile directly; each read creates a new wrapper around it.
            Return New WSChillerProfilesObject(EfficiencyProfile)
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As ComponentType
        Get
            Return ComponentType.WSChiller
        End Get
    End Property

    <Browsable(False)>
    Public Property FuelSource As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As FuelSource)
            FuelSourceField = value
        End Set
    End Property

    <Browsable(False)>
    <OurDisplayName("LBL_DesignDeltaTLeftDegC")>
    Public Property DesignDeltaTLeft As Double
        Get
            Return DesignDeltaTLeftField
        End Get
        Set(value As Double)
            DesignDeltaTLeftField = value
        End Set
    End Property

    <Browsable(False)>
    <OurDisplayName("LBL_DesignDeltaTRightDegC")>
    Public Property DesignDeltaTRight As Double
        Get
            Return DesignDeltaTRightField
        End Get
        Set(value As Double)
            DesignDeltaTRightField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property CapacityLeft As Double
        Get
            Return CapacityLeftField
        End Get
        Set(value As Double)
            CapacityLeftField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property CapacityRight As Double
        Get
            Return CapacityRightField
        End Get
        Set(value As Double)
            CapacityRightField = value
        End Set
    End Property

    <Browsable(False)>
    <[ReadOnly](True)>
    <OurDisplayName("LBL_DesignPressureDropLeftKPA")>
    Public Property DesignPressureDropLeft As Double
        Get
            Return PressureDropLeftField
        End Get
        Set(value As Double)
            PressureDropLeftField = value
        End Set
    End Property

    <Browsable(False)>
    <[ReadOnly](True)>
    <OurDisplayName("LBL_DesignPressureDropRightKPA")>
    Public Property DesignPressureDropRight As Double
        Get
            Return PressureDropRightField
        End Get
        Set(value As Double)
            PressureDropRightField = value
        End Set
    End Property

    <Browsable(False)>
    <OurDisplayName("LBL_SupplyTempReset")>
    Public Property SupplyTempReset As Boolean
        Get
            Return SupplyTempResetField
        End Get
        Set(value As Boolean)
            SupplyTempResetField = value
        End Set
    End Property

    <Browsable(False)>
    <OurDisplayName("LBL_SetpointDegC")>
    <System.ComponentModel.DefaultValue(GetType(Double), "12.0")>
    Public Property Setpoint As Double
        Get
            Return SetpointField
        End Get
        Set(value As Double)
            SetpointField = value
        End Set
    End Property

    <OurDisplayName("LBL_Duty")>
    <Editor(GetType(SizedCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property Duty As String
        Get
            Dim s As String = ""
            ' Example: a stored -1 shows the localized sized label, while any other value, such as
            ' 5000, is formatted by Converter with code 51.
            If DutyField = -1 Then
                s = rm.GetString("LBL_Sized")
            Else
                s = Converter.GetStringByValue(DutyField, 51)
            End If
            Return s
        End Get
        Set(value As String)
            ' Only Systems and NPOStudio accept an edit; UKBRStudio forces the duty back to sized
            ' whatever the input, and any other client leaves DutyField unchanged.
            Select Case LaunchClient
                Case LaunchClientType.Systems, LaunchClientType.NPOStudio
                    If value = rm.GetString("LBL_Sized") Then 'MAGIC_STRING
                        DutyField = -1
                    ElseIf value = rm.GetString("LBL_Value") Then 'MAGIC_STRING
                        ' Picking the generic value label seeds a fixed duty of 5000, which from
                        ' then on displays as a number instead of a label.
                        DutyField = 5000
                    Else
                        ' Any other text is parsed by Converter with the same code 51 that the
                        ' getter formats with.
                        DutyField = Converter.GetValueByString(value, 51)
                    End If
                Case LaunchClientType.UKBRStudio
                    DutyField = -1
                Case Else
                    Return
            End Select
        End Set
    End Property

    <Browsable(False)>
    Public Property EfficiencyProfile As System.Collections.Generic.List(Of COPPoint)
        Get
            Return ProfileField
        End Get
        Set(value As System.Collections.Generic.List(Of COPPoint))
            ProfileField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property MotorEfficiency As Double
        Get
            Return MotorEfficiencyField
        End Get
        Set(value As Double)
            MotorEfficiencyField = value
        End Set
    End Property

    ''' <summary>
    ''' This is the grid-facing view of MotorEfficiency: the same field, formatted and parsed by
    ''' Converter with code 202.
    ''' </summary>
    <OurDisplayName("LBL_MotorEfficiency")>
    Public Property MotorEfficiencyConv As String
        Get
            Return Converter.GetStringByValue(MotorEfficiencyField, 202)
        End Get
        Set(value As String)
            Dim d As Double
            d = Converter.GetValueByString(value, 202)
            MotorEfficiencyField = d
        End Set
    End Property

#Region "Cloning"
    ''' <summary>
    ''' srcs and dcs map originals to their copies, so the clone refers to the copied fuel source
    ''' and design condition; a missing key raises KeyNotFoundException.
    ''' </summary>
    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim C As New compWSChiller
        C.Name = Name
        C.CapacityLeft = CapacityLeft
        C.CapacityRight = CapacityRight
        C.DesignDeltaTLeft = DesignDeltaTLeft
        C.DesignDeltaTRight = DesignDeltaTRight
        ' The duty is copied as the stored value, so a fixed or sized duty is kept under every client.
        C.DutyField = DutyField
        C.DesignPressureDropLeft = DesignPressureDropLeft
        C.DesignPressureDropRight = DesignPressureDropRight
        C.Setpoint = Setpoint
        C.SupplyTempReset = SupplyTempReset
        C.MotorEfficiency = MotorEfficiency
        C.EfficiencyProfile.Clear()
        C.EfficiencyProfile.Clear()
        ' Each point is copied into a new COPPoint, so later edits to either profile, including
        ' through the editor, leave the other unchanged.
        For Each pt As COPPoint In EfficiencyProfile
            C.EfficiencyProfile.Add(New COPPoint(pt.X, pt.Y))
        Next
        If Me.DesignCondition IsNot Nothing And dcs IsNot Nothing Then
            C.DesignCondition = dcs.Item(Me.DesignCondition)
        End If
        If Not Me.FuelSource Is Nothing And Not srcs Is Nothing Then C.FuelSource = srcs(Me.FuelSource)
        Return C
    End Function
#End Region

#Region "PlantRoomXML"
    ''' <summary>
    ''' With bAdd true, obj is a TPD.PlantRoom that gets a new water source chiller; otherwise obj
    ''' is an existing TPD.WaterSourceChiller, which is rewritten in place.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim wsc As TPD.WaterSourceChiller
        If bAdd Then
            wsc = DirectCast(obj, TPD.PlantRoom).AddWaterSourceChiller
        Else
            wsc = DirectCast(obj, TPD.WaterSourceChiller)
            Dim pr As TPD.PlantRoom = wsc.GetPlantRoom
        End If
        wsc.Name = Name
        ' Left values go to the TPD object's first slot and right values to its second.
        wsc.DesignDeltaT1 = DesignDeltaTLeft
        wsc.DesignDeltaT2 = DesignDeltaTRight
        wsc.DesignPressureDrop1 = DesignPressureDropLeft
        wsc.DesignPressureDrop2 = DesignPressureDropRight
        wsc.Setpoint.Value = Setpoint
        wsc.MotorEfficiency.Value = MotorEfficiency
        ' A fixed duty is written as a value. The -1 marker instead exports a sized duty, linked
        ' to the design condition's TPD load object when a condition is set.
        If DutyField <> -1 Then
            wsc.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
            wsc.Duty.Value = DutyField
        Else
            wsc.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
            If Me.DesignCondition IsNot Nothing Then
                wsc.Duty.AddDesignCondition(DirectCast(Me.DesignCondition.TPDObject, TPD.DesignConditionLoad))
            End If
        End If
        Dim index = 1
        ' The base efficiency is set to 1 and old modifiers are cleared, so exporting again to the
        ' same chiller replaces the curve rather than stacking a second one.
        wsc.Efficiency.Value = 1
        wsc.Efficiency.ClearModifiers()
        ' The profile becomes a modifier table keyed on load with no multiplier; Clear empties the
        ' table before each profile point is added in list order.
        With wsc.Efficiency.AddModifierTable
            .Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierNone
            .SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDomainLoad)
            .Clear()
            For Each p As COPPoint In EfficiencyProfile
                .AddPoint(p.X, p.Y)
            Next
        End With
        If Not FuelSource Is Nothing Then
            With FuelSource
                ' The fuel source is attached in slot 1, the only slot this method writes.
                wsc.SetFuelSource(index, .TPDObject)
            End With
        End If

        ' Records the exported chiller's GUID and object on this component, replacing any earlier
        ' ones.
        GUID = wsc.GUID
        TPDObject = wsc
        Return wsc
    End Function

#End Region

    ''' <summary>
    ''' Results and demand are both returned as new, empty collections.
    ''' </summary>
    Public Overrides Function GetResults() As Object
        Return New Collection(Of ResultContainer)
    End Function

    Public Function GetDemand()
        Return New Collection(Of ResultContainer)
    End Function

    ''' <summary>
    ''' These setters are the callbacks handed to SerialiseIndex, through which a read restores the
    ''' referenced object.
    ''' </summary>
    Public Sub SetDesignCondition(ByVal y As DesignCondition)
        Me.DesignConditionField = y
    End Sub

    Public Sub SetFuelSource(y As FuelSource)
        FuelSourceField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("SupplyTempReset", SupplyTempResetField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("Duty", DutyField)
        node.Serialise("CapacityLeft", CapacityLeftField)
        node.Serialise("CapacityRight", CapacityRightField)
        node.Serialise("DesignDeltaTLeft", DesignDeltaTLeftField)
        node.Serialise("DesignDeltaTRight", DesignDeltaTRightField)
        ' The fuel source and design condition go through SerialiseIndex against the project's
        ' plant room lists, with the Set methods as callbacks, rather than being written as inline
        ' values.
        node.SerialiseIndex("FuelSource", TheProject.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise("PressureDropLeft", PressureDropLeftField)
        node.Serialise("PressureDropRight", PressureDropRightField)
        node.Serialise("Profile", ProfileField)
        node.SerialiseIndex("DesignCondition", TheProject.Plantroom.DesignConditions, DesignConditionField, New Action(Of DesignCondition)(AddressOf SetDesignCondition))
        node.Serialise("MotorEfficiency", MotorEfficiencyField)
    End Sub

End Class

''' <summary>
''' Property-grid wrapper for the chiller's efficiency points; it displays the localized
''' click-to-edit text and exposes the list to ChillerEditor.
''' </summary>
Public Class WSChillerProfilesObject
    Public profiles As System.Collections.Generic.List(Of COPPoint)
    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager
    Sub New(prof As System.Collections.Generic.List(Of COPPoint))
        profiles = prof
    End Sub
    Public Overrides Function ToString() As String
        Return rm.GetString("LBL_ClickToEdit") 'MAGIC_STRING'
    End Function
End Class
