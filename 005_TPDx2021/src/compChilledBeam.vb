' Models a chilled beam inside a chilled-beam system group member: passive, active, or active with
' heating, with a cooling duty, an optional heating duty, size fractions, design conditions, and
' the plant cool and heat groups that serve it. The property setters take localized strings from
' the property grid, and changing Type also keeps the parent member's zone heating type in step
' with it. Export writes these settings onto a ChilledBeam object, creating one in a SystemZone or
' updating an existing one, and then stores that object's GUID. Serialise persists the fields,
' saving groups and design conditions as references into the project plant room's collections; the
' Set methods restore them.
Imports TPD
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Public Class compChilledBeam
    Inherits sysCompBase
    Public Sub New(sys As HVACBase)
        MyBase.New(sys)
        Init()
    End Sub
    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.ChilledBeam
        End Get
    End Property
    ''' <summary>
    ''' 0 is passive, 1 is active and 2 is active with heating. Type maps these to localized labels,
    ''' and Export maps them to a zone position and flags.
    ''' </summary>
    Private typeField As Integer = 0
    <OurDisplayName("LBL_Type")>
    <Editor(GetType(ChilledBeamTypeCombo), GetType(UITypeEditor))>
    Public Property Type() As String
        Get
            ' Any other stored value gives an empty string.
            Dim val As String = ""
            Select Case typeField
                Case 1 : val = RM.GetString("LBL_Active")
                Case 0 : val = RM.GetString("LBL_Passive")
                Case 2 : val = RM.GetString("LBL_ActiveWithHeating")
            End Select
            Return val
        End Get
        Set(value As String)
            ' Labels are matched against the localized strings, so the value must come from the
            ' same resources. An unmatched string leaves typeField unchanged, but Init still runs.
            Select Case value
                Case RM.GetString("LBL_Active")
                    typeField = 1
                    TasAssert(ParentObject.GetType() Is GetType(sysChilledBeamGrpMember))
                    Dim sbgm As sysChilledBeamGrpMember = ParentObject
                    ' Only the with-heating type may keep beam heating, so active and passive
                    ' beams fall back to radiators.
                    If (sbgm.ZoneHeating.TypeVal = tpdxEnums.ZoneHeatingType.BeamHeating) Then
                        sbgm.ZoneHeating.TypeVal = tpdxEnums.ZoneHeatingType.Radiator
                    End If
                Case RM.GetString("LBL_Passive")
                    typeField = 0
                    TasAssert(ParentObject.GetType() Is GetType(sysChilledBeamGrpMember))
                    Dim sbgm As sysChilledBeamGrpMember = ParentObject
                    If (sbgm.ZoneHeating.TypeVal = tpdxEnums.ZoneHeatingType.BeamHeating) Then
                        sbgm.ZoneHeating.TypeVal = tpdxEnums.ZoneHeatingType.Radiator
                    End If
                Case RM.GetString("LBL_ActiveWithHeating")
                    typeField = 2
                    TasAssert(ParentObject.GetType() Is GetType(sysChilledBeamGrpMember))
                    Dim sbgm As sysChilledBeamGrpMember = ParentObject
                    ' Active with heating forces the member's zone heating to beam heating, which
                    ' Export pairs with Flags 1 and the heating duty.
                    If (sbgm.ZoneHeating.TypeVal <> tpdxEnums.ZoneHeatingType.BeamHeating) Then
                        sbgm.ZoneHeating.TypeVal = tpdxEnums.ZoneHeatingType.BeamHeating
                    End If
            End Select
            ' Reruns Init after every type change; the InductionRatio setter does the same.
            Init()
        End Set
    End Property

    ''' <summary>
    ''' Default 4.5; each change reruns Init.
    ''' </summary>
    Private inductionRatioField As Double = 4.5
    <OurDisplayName("LBL_InductionRatio")>
    Public Property InductionRatio() As Double
        Get
            Return inductionRatioField
        End Get
        Set(value As Double)
            inductionRatioField = value
            Init()
        End Set
    End Property

    ''' <summary>
    ''' Raw bypass factor, default 0.1, which Export writes to the beam's BypassFactor profile data;
    ''' the grid edits it through BypassFactorConv.
    ''' </summary>
    Private BypassFactorField As Double = 0.1
    <Browsable(False)>
    Public Property BypassFactor() As Double
        Get
            Return BypassFactorField
        End Get
        Set(value As Double)
            BypassFactorField = value
        End Set
    End Property
    ''' <summary>
    ''' Grid-facing view of BypassFactorField, converted between the stored value and display units
    ''' by Converter with unit code 201.
    ''' </summary>
    <OurDisplayName("LBL_BypassFactor")>
    Public Property BypassFactorConv() As String
        Get
            Return Converter.GetStringByValue(BypassFactorField, 201, 0, -1)
        End Get
        Set(value As String)
            Dim v As Double = Converter.GetValueByString(value, 201, -1, 0)
            BypassFactorField = v
        End Set
    End Property

    ''' <summary>
    ''' -1 marks a sized duty; any other value is a fixed duty, shown in user units.
    ''' </summary>
    Private DutyField As Double = -1
    <OurDisplayName("LBL_Duty")>
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property Duty() As String
        Get
            Dim val As String = ""
            If (DutyField = -1) Then
                val = RM.GetString("LBL_Sized")
            Else
                'changed to User Unit
                val = Converter.GetStringByValue(DutyField, 51, 0, -1)
            End If
            Return val
        End Get
        Set(value As String)
            ' Only the Systems and NPOStudio clients keep a user value. UKBRStudio always resets
            ' the duty to sized, and any other client leaves the field unchanged.
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio
                    If (value = RM.GetString("LBL_Sized")) Then
                        DutyField = -1
                    ElseIf (value = RM.GetString("LBL_Value")) Then
                        ' Choosing the value option starts from a default of 5000 rather than a
                        ' parsed number.
                        DutyField = 5000
                    Else
                        'changed to User Unit
                        DutyField = Converter.GetValueByString(value, 51, -1, 0)
                    End If
                Case tpdxEnums.LaunchClientType.UKBRStudio
                    'HACK!!, Regs impact
                    '5000 is correct default, but if the default is not sized on the plant panel, 
                    'but a value (5000) is used, then as a result, the value passed should be "-1" for the regs.
                    DutyField = -1
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Fraction applied to a sized cooling duty at export, default 1; the grid edits it through
    ''' SizeFractionEx with Converter unit code 213.
    ''' </summary>
    Private sizeFractionField As Double = 1
    <Browsable(False)>
    Public Property SizeFraction() As Double
        Get
            Return sizeFractionField
        End Get
        Set(value As Double)
            sizeFractionField = value
        End Set
    End Property
    <OurDisplayName("LBL_SizeFraction")>
    Public Property SizeFractionEx() As String
        Get
            Return Converter.GetStringByValue(sizeFractionField, 213, 0, -1)
        End Get
        Set(value As String)
            sizeFractionField = Converter.GetValueByString(value, 213, -1, 0)
        End Set
    End Property

    ''' <summary>
    ''' When LCUKBR() is true, setting the group through the property also links the parent's
    ''' regulations system object to the group's cooling circuit; SetCoolGroup skips that link.
    ''' </summary>
    Private CoolGroupField As CoolGroup = Nothing
    <Browsable(False)>
    Public Property CoolGroup() As CoolGroup
        Get
            Return CoolGroupField
        End Get
        Set(value As CoolGroup)
            CoolGroupField = value
            If LCUKBR() Then
                If value IsNot Nothing Then
                    CType(ParentObject.RegsObject, BRUKL_System).BRUKL_CoolCirc = CType(value.RegsObject, BRUKL_CoolCirc)
                Else
                    CType(ParentObject.RegsObject, BRUKL_System).BRUKL_CoolCirc = Nothing
                End If
            End If
        End Set
    End Property
    Private designConditionField As DesignCondition = Nothing
    <Browsable(False)>
    Public Property DesignCondition() As DesignCondition
        Get
            Return designConditionField
        End Get
        Set(value As DesignCondition)
            designConditionField = value
        End Set
    End Property
    ''' <summary>
    ''' Follows the same sized/valued rule as DutyField, with -1 meaning sized. It is hidden from
    ''' the grid and exported only for type 2.
    ''' </summary>
    Private HeatingDutyField As Double = -1
    <Browsable(False)>
    Public Property HeatingDuty() As String
        Get
            Dim val As String = ""
            If (HeatingDutyField = -1) Then
                val = RM.GetString("LBL_Sized")
            Else
                'changed to User Unit
                val = Converter.GetStringByValue(HeatingDutyField, 51, 0, -1)
            End If
            Return val
        End Get
        Set(value As String)
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio
                    If (value = RM.GetString("LBL_Sized")) Then
                        HeatingDutyField = -1
                    ElseIf (value = RM.GetString("LBL_Value")) Then
                        'this is to reset it to a number if it has changed
                        HeatingDutyField = 5000
                    Else
                        'changed to User Unit
                        HeatingDutyField = Converter.GetValueByString(value, 51, -1, 0)
                    End If
                Case tpdxEnums.LaunchClientType.UKBRStudio
                    'HACK!!, Regs impact
                    '5000 is correct default, but if the default is not sized on the plant panel, 
                    'but a value (5000) is used, then as a result, the value passed should be "-1" for the regs.
                    HeatingDutyField = -1
            End Select
        End Set
    End Property
    Private HeatingDesignConditionField As DesignCondition = Nothing
    <Browsable(False)>
    Public Property HeatingDesignCondition() As DesignCondition
        Get
            Return HeatingDesignConditionField
        End Get
        Set(value As DesignCondition)
            HeatingDesignConditionField = value
        End Set
    End Property

    Private HeatingSizeFractionField As Double = 1
    <Browsable(False)>
    Public Property HeatingSizeFraction() As Double
        Get
            Return HeatingSizeFractionField
        End Get
        Set(value As Double)
            HeatingSizeFractionField = value
        End Set
    End Property

    ''' <summary>
    '''  Heating Group - NOT visible by default.
    ''' </summary>
    Private HeatingGroupField As HeatGroup = Nothing
    ''' <summary>
    ''' When LCUKBR() is true, the setter mirrors the group into the parent regulations object's
    ''' heating circuit, or clears it when value is Nothing.
    ''' </summary>
    <Browsable(False)>
    Public Property HeatingGroup() As HeatGroup
        Get
            Return HeatingGroupField
        End Get
        Set(value As HeatGroup)
            HeatingGroupField = value
            If LCUKBR() Then
                If value IsNot Nothing Then
                    CType(ParentObject.RegsObject, BRUKL_System).BRUKL_HeatCirc = CType(value.RegsObject, BRUKL_HeatCirc)
                Else
                    CType(ParentObject.RegsObject, BRUKL_System).BRUKL_HeatCirc = Nothing
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copies the settings into a new beam under sys. dcs and grps map old design conditions and
    ''' groups to their copies; references are left unset when a map is Nothing, and a key missing
    ''' from a map throws KeyNotFoundException.
    ''' </summary>
    Public Overrides Function Clone(sys As HVACBase, dcs As Dictionary(Of TPDx2021.DesignCondition, TPDx2021.DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As TPDx2021.compBase
        Dim comp As New compChilledBeam(sys)
        comp.GroupType = GroupType
        comp.GUID = GUID
        comp.Name = Name
        ' Type is copied through its label setter, which reruns Init and asserts that the new
        ' parent is a sysChilledBeamGrpMember.
        comp.Type = Type
        comp.InductionRatio = InductionRatio
        comp.BypassFactor = BypassFactor
        ' Duty is copied through its display string, so the setter's rules for the current launch
        ' client apply, and under UKBRStudio the copy is always sized. HeatingDutyField, by
        ' contrast, is copied directly.
        comp.Duty = Duty
        comp.SizeFraction = SizeFraction
        comp.HeatingDutyField = HeatingDutyField
        comp.HeatingSizeFraction = HeatingSizeFraction
        If (DesignCondition IsNot Nothing) AndAlso (Not dcs Is Nothing) Then
            comp.DesignCondition = dcs(DesignCondition)
        End If
        If (CoolGroup IsNot Nothing) AndAlso (Not grps Is Nothing) Then
            ' Assigning through the property rather than SetCoolGroup also updates the regulations
            ' link.
            comp.CoolGroup = CType(grps(CoolGroup), CoolGroup)
        End If
        If (HeatingDesignCondition IsNot Nothing) AndAlso (Not dcs Is Nothing) Then
            comp.HeatingDesignCondition = dcs(HeatingDesignCondition)
        End If
        If (HeatingGroup IsNot Nothing) AndAlso (Not grps Is Nothing) Then
            comp.HeatingGroup = CType(grps(HeatingGroup), HeatGroup)
        End If
        Return comp
    End Function
    ''' <summary>
    ''' implement export for active passive boxes in zone
    ''' if zone object is passed the box is created from the add
    ''' if box is passed this is updated
    ''' </summary>
    Public Overloads Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        ' With bAdd, obj is a SystemZone and a new beam is added to it; otherwise obj is an
        ' existing ChilledBeam whose settings are overwritten.
        Dim box As ChilledBeam = Nothing
        If (bAdd) Then
            box = CType(obj, SystemZone).AddChilledBeam()
        Else
            box = CType(obj, ChilledBeam)
        End If
        If (Me.CoolGroup IsNot Nothing) Then
            Dim y = Me.CoolGroup
            box.SetCoolingGroup(y.TPDObject)
        End If
        ' Duty returns the Sized label whenever DutyField is -1, so this test chooses between a
        ' sized duty and a fixed value.
        If (Duty = RM.GetString("LBL_Sized")) Then
            'group now done with the API calls SetCoolingGroup()/SetHeatingGroup() and no longer just persisted in any old order
            CType(box.CoolingDuty, ISizedVariable).Type = tpdSizedVariable.tpdSizedVariable_sized
            If Not LCUKBR() Then
                ' When LCUKBR() is true, the size fraction is not written.
                CType(box.CoolingDuty, ISizedVariable).SizeFraction = sizeFractionField
            End If
            If (DesignCondition IsNot Nothing) Then
                CType(box.CoolingDuty, ISizedVariable).AddDesignCondition(DesignCondition.TPDObject)
            End If
        Else
            CType(box.CoolingDuty, ISizedVariable).Type = tpdSizedVariable.tpdSizedVariable_valued
            box.CoolingDuty.Value = DutyField
        End If

        CType(box.BypassFactor, IProfileData).Value = BypassFactor
        Select Case typeField
            ' Both active types export as active; only Flags tells them apart.
            Case 1, 2 : box.ZonePosition = tpdZoneComponentPosition.tpdZoneComponentPosition_active
            Case 0 : box.ZonePosition = tpdZoneComponentPosition.tpdZoneComponentPosition_passive
        End Select
        box.DesignFlowType = tpdFlowRateType.tpdFlowRateType_Airflow
        ' Type 2 sets Flags to 1 and exports the heating group and heating duty; the other types
        ' set Flags to 0 and write no heating data.
        If (typeField = 2) Then
            box.Flags = 1
            If (HeatingGroup IsNot Nothing) Then
                Dim y = HeatingGroup
                box.SetHeatingGroup(y.TPDObject)
            End If
            If (HeatingDuty = RM.GetString("LBL_Sized")) Then
                CType(box.HeatingDuty, ISizedVariable).Type = tpdSizedVariable.tpdSizedVariable_sized
                If Not LCUKBR() Then
                    CType(box.HeatingDuty, ISizedVariable).SizeFraction = HeatingSizeFractionField
                End If
                If (HeatingDesignCondition IsNot Nothing) Then
                    CType(box.HeatingDuty, ISizedVariable).AddDesignCondition(HeatingDesignCondition.TPDObject)
                End If
            Else
                CType(box.HeatingDuty, ISizedVariable).Type = tpdSizedVariable.tpdSizedVariable_valued
                box.HeatingDuty.Value = HeatingDutyField
            End If
        Else
            box.Flags = 0
        End If
        'store the guid against the object
        GUID = CObj(box).GUID
        Return box
    End Function

    ''' <summary>
    ''' The Set methods assign fields directly and act as SerialiseIndex callbacks, so restoring
    ''' from a file does not rerun the regulations linking in the group setters.
    ''' </summary>
    Public Sub SetDesignCondition(ByVal y As DesignCondition)
        Me.designConditionField = y
    End Sub

    Public Sub SetCoolGroup(ByVal y As CoolGroup)
        Me.CoolGroupField = y
    End Sub

    Public Sub SetHeatingGroup(ByVal y As HeatGroup)
        Me.HeatingGroupField = y
    End Sub

    Public Sub SetHeatingDesignCondition(ByVal y As DesignCondition)
        Me.HeatingDesignConditionField = y
    End Sub

    ''' <summary>
    ''' The keys name the persisted fields. Groups and design conditions are written as references
    ''' into the project plant room's CoolGroups, HeatGroups and DesignConditions lists, so those
    ''' lists must be reachable through ParentObject.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("type", typeField)
        node.Serialise("inductionRatio", inductionRatioField)
        node.Serialise("BypassFactor", BypassFactorField)
        node.Serialise("Duty", DutyField)
        node.Serialise("sizeFraction", sizeFractionField)
        node.SerialiseIndex("CoolGroup", Me.ParentObject.Project.Plantroom.CoolGroups, CoolGroupField, AddressOf SetCoolGroup)
        node.SerialiseIndex("designCondition", Me.ParentObject.Project.Plantroom.DesignConditions, designConditionField, AddressOf SetDesignCondition)
        node.Serialise("HeatingDuty", HeatingDutyField)
        node.Serialise("HeatingSizeFraction", HeatingSizeFractionField)
        node.SerialiseIndex("HeatingGroup", Me.ParentObject.Project.Plantroom.HeatGroups, HeatingGroupField, AddressOf SetHeatingGroup)
        node.SerialiseIndex("HeatingDesignCondition", Me.ParentObject.Project.Plantroom.DesignConditions, HeatingDesignConditionField, AddressOf SetHeatingDesignCondition)
    End Sub


End Class
