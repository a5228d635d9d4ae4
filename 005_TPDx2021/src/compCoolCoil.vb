' Holds the settings of a cooling coil, shows them in a property grid as converted strings, and
' writes them to either a TPD cooling coil or a TPD DX coil. Each hidden numeric property shares
' its backing field with a string property that runs through Converter in both directions. A
' DutyField of -1 marks a sized duty, and both export methods pick sized or specified duty by
' comparing the Duty text with the localised sized label. Group and design-condition links are
' held as references and serialised by index into the plantroom lists, with the Set subs passed to
' SerialiseIndex as setters.
Option Strict Off
Option Explicit On

Public Class compCoolCoil
	Inherits sysCompBase

	Private BypassFactorField As Double = 0.1
    ''' <summary>
    ''' A value of -1 marks a sized duty and any other value is a specified duty. Duty and DutyValue
    ''' test for it, and the exports reach it through the Duty text.
    ''' </summary>
    Private DutyField As Double = -1
	Private DeltaTField As Double = 8
	Private SizeFractionField As Double = 1
	''' <summary>
	''' ResetTemp also reads and writes this field, through a different converter code.
	''' </summary>
	Private DehumDewpointField As Double = 13

	Private RefGroupField As RefGroup = Nothing

	Private CoolGroupField As CoolGroup = Nothing

	Private designConditionField As DesignCondition = Nothing

	Private HasSetpointField As Boolean = False

	Private HasDehumDewpointField As Boolean = False

	Public Sub New(ByVal sys As HVACBase)
		MyBase.New(sys)
		Init()
	End Sub

	Protected Overrides Sub Init()
		Name = RM.GetString("LBL_CoolingCoil")
	End Sub

	<System.ComponentModel.Browsable(False)> Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
		Get
			Return tpdxEnums.ComponentType.CoolCoil
		End Get
	End Property

    <System.ComponentModel.Browsable(False)>
    Public Property HasSetpoint() As Boolean
		Get
			Return HasSetpointField
		End Get
		Set(ByVal Value As Boolean)
			HasSetpointField = Value
		End Set
	End Property

    <System.ComponentModel.Browsable(False)>
    Public Overridable Property HasDehumDewpoint() As Boolean
		Get
			Return HasDehumDewpointField
		End Get
		Set(ByVal Value As Boolean)
			HasDehumDewpointField = Value
		End Set
	End Property

    <System.ComponentModel.Browsable(False)> Public Property DeltaT() As Double
		Get
			Return DeltaTField
		End Get
		Set(ByVal Value As Double)
			DeltaTField = Value
		End Set
	End Property

	''' <summary>
	''' Grid-facing text form of DeltaT. The getter and setter pass the same converter code 22 with
	''' their trailing arguments swapped, so a value is converted out for display and back in on
	''' edit.
	''' </summary>
	<OurDisplayName("LBL_DeltaT")> Public Property DeltaTConv() As String
		Get
			Return Converter.GetStringByValue(DeltaTField, _
			22, _
			0, -1)
		End Get
		Set(ByVal Value As String)
			Dim d As Double = CDbl(Converter.GetValueByString(Value, 22, -1, 0))
			DeltaTField = d
		End Set
	End Property

    <System.ComponentModel.Browsable(False)> Public Property BypassFactor() As Double
		Get
			Return BypassFactorField
		End Get
		Set(ByVal Value As Double)
			BypassFactorField = Value
		End Set
	End Property

	<OurDisplayName("LBL_BypassFactor")> Public Property BypassFactorConv() As String
		Get
			Return Converter.GetStringByValue(BypassFactorField, 201, 0, -1)
		End Get
		Set(ByVal Value As String)
            Dim d As Double = CDbl(Converter.GetValueByString(Value, 201, -1, 0))
			BypassFactorField = d
		End Set
	End Property

    <System.ComponentModel.Browsable(False)> Public Property DehumDewpoint() As Double
		Get
			Return DehumDewpointField
		End Get
		Set(ByVal Value As Double)
			DehumDewpointField = Value
		End Set
	End Property

	<OurDisplayName("LBL_DehumDewpoint")> Public Property DehumDewpointConv() As String
		Get
			Return Converter.GetStringByValue(DehumDewpointField, 21, 0, -1)
		End Get
		Set(ByVal Value As String)
            Dim d As Double = CDbl(Converter.GetValueByString(Value, 21, -1, 0))
			DehumDewpointField = d
		End Set
	End Property

    <OurDisplayName("LBL_Duty"), System.ComponentModel.Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Duty() As String
		Get
            Dim s As String = ""
			' The sentinel shows as the localised sized label, so the text never shows -1 itself.
			If DutyField = -1 Then
                s = RM.GetString("LBL_Sized")
            Else
                s = Converter.GetStringByValue(DutyField, 51, 0, -1)
            End If
            Return s
        End Get
        Set(ByVal Value As String)
			' The setter depends on the launch client. Under Systems or NPOStudio, the sized label
			' gives -1, the value label gives a specified 5000, and any other text is parsed as a
			' number. Under UKBRStudio every input forces sized, and any other client type leaves
			' the field unchanged.
			Select Case LaunchClient
				Case LaunchClientType.Systems, LaunchClientType.NPOStudio
                    If Value = RM.GetString("LBL_Sized") Then
                        DutyField = -1
                    ElseIf Value = RM.GetString("LBL_Value") Then
                        ' Choosing the value label switches from sized to a specified duty seeded
                        ' at 5000, which a later edit can overwrite.
                        DutyField = 5000
                    Else
                        Dim d As Double = CDbl(Converter.GetValueByString(Value, 51, -1, 0))
                        DutyField = d
                    End If
                Case LaunchClientType.UKBRStudio
                    DutyField = -1
            End Select
        End Set
	End Property

    ''' <summary>
    ''' Numeric duty with the sentinel mapped to zero: DutyField -1 gives 0, and 7500 gives 7500.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property DutyValue() As Double
		Get
            If DutyField = -1 Then
                DutyValue = 0
            Else
                DutyValue = DutyField
            End If
        End Get
	End Property

    <System.ComponentModel.Browsable(False)> Public Property SizeFraction() As Double
		Get
			Return SizeFractionField
		End Get
		Set(ByVal Value As Double)
			SizeFractionField = Value
		End Set
	End Property

    <OurDisplayName("LBL_SizeFraction")> Public Property SizeFractionEx() As String
		Get
			Return Converter.GetStringByValue(SizeFractionField, 213, 0, -1)
		End Get
		Set(ByVal Value As String)
            SizeFractionField = Converter.GetValueByString(Value, 213, -1, 0)
		End Set
	End Property

    <System.ComponentModel.Browsable(False)>
    Public Property CoolGroup() As CoolGroup
		Get
			Return CoolGroupField
		End Get
		Set(ByVal Value As CoolGroup)
            ' Under LCUKBR the setter also mirrors the link onto the parent system's regulations
            ' object, cast to BRUKL_System, and assigning Nothing clears BRUKL_CoolCirc.
            ' SetCoolGroup writes the field directly and skips this mirroring.
            CoolGroupField = Value
            If LCUKBR() Then
				If Not Value Is Nothing Then
					CType(Me.ParentObject.RegsObject, BRUKL_System).BRUKL_CoolCirc = CType(Value.RegsObject, BRUKL_CoolCirc)
				Else
					CType(Me.ParentObject.RegsObject, BRUKL_System).BRUKL_CoolCirc = Nothing
				End If
			End If
		End Set
	End Property

    <System.ComponentModel.Browsable(False)>
    Public Property RefrigerantGroup() As RefGroup
		Get
			Return RefGroupField
		End Get
		Set(ByVal Value As RefGroup)
			RefGroupField = Value
		End Set
	End Property

    <System.ComponentModel.Browsable(False)>
    Public Property DesignCondition() As DesignCondition
		Get
			Return designConditionField
		End Get
		Set(ByVal Value As DesignCondition)
			designConditionField = Value
		End Set
	End Property

	<OurDisplayName("LBL_SupplyTemperatureReset"), System.ComponentModel.Editor(GetType(YesNoCombo), GetType(System.Drawing.Design.UITypeEditor))> Public Property SupplyTemperatureReset() As String
		Get
			' The flag is kept as extra option 1 in the base class, not in a field of this class,
			' and any text other than the Yes label stores False.
			If UsesExtraOption(1) = True Then
				SupplyTemperatureReset = RM.GetString("LBL_Yes")
			Else
				SupplyTemperatureReset = RM.GetString("LBL_No")
			End If
		End Get
		Set(ByVal Value As String)
			If Value = RM.GetString("LBL_Yes") Then
				SetExtraOption(1, True)
			Else
				SetExtraOption(1, False)
			End If
			If ActiveGrid Is Nothing = False Then
				ActiveGrid.Refresh()
			End If
		End Set
	End Property

	''' <summary>
	''' Uses DehumDewpoint as its store but converts with code 22, like DeltaT, instead of the code
	''' 21 that DehumDewpointConv uses. The two grid rows therefore show and edit the same value
	''' through different conversions.
	''' </summary>
	<OurDisplayName("LBL_ResetTemperatureIncrease")> Public Property ResetTemp() As String
		Get
			Return Converter.GetStringByValue(DehumDewpoint, 22, _
			0, -1)
		End Get
		Set(ByVal Value As String)
			Dim d As Double = CDbl(Converter.GetValueByString(Value, 22, -1, 0))
			DehumDewpoint = d
		End Set
	End Property

    ''' <summary>
    ''' Builds a coil for sys and copies the settings onto it. Linked objects are remapped through
    ''' dcs and grps, so each linked design condition or group must be a key there, or the
    ''' Dictionary indexer throws KeyNotFoundException. A null dictionary leaves that link empty on
    ''' the copy.
    ''' </summary>
    Public Overrides Function Clone(ByVal sys As HVACBase, ByVal dcs As Dictionary(Of DesignCondition, DesignCondition), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim d As New compCoolCoil(sys)
        d.BypassFactor = BypassFactor
        d.GroupType = Me.GroupType
        ' Copied as display text, so it goes through the Duty setter and its launch-client rules.
        ' Under UKBRStudio or an unlisted client the copy stays sized, and a specified duty is
        ' parsed back from its converted string.
        d.Duty = Me.Duty
        d.GUID = Me.GUID
        d.Name = Me.Name
        d.HasSetpoint = Me.HasSetpoint
        d.DeltaT = Me.DeltaT
        d.HasDehumDewpoint = Me.HasDehumDewpoint
        d.DehumDewpoint = Me.DehumDewpoint
        d.SizeFraction = Me.SizeFraction
        d.SpecialOptions = Me.SpecialOptions
        If Not Me.DesignCondition Is Nothing Then
            If Not dcs Is Nothing Then d.DesignCondition = dcs(Me.DesignCondition)
        End If
        If Not Me.CoolGroup Is Nothing Then
            ' Goes through the CoolGroup property setter, so under LCUKBR it also updates the
            ' regulations object of the copy's parent.
            If Not grps Is Nothing Then d.CoolGroup = DirectCast(grps(Me.CoolGroup), CoolGroup)
        End If
        If Not Me.RefrigerantGroup Is Nothing Then
            If Not grps Is Nothing Then d.RefrigerantGroup = DirectCast(grps(Me.RefrigerantGroup), RefGroup)
        End If
        Return d
    End Function

    ''' <summary>
    ''' When bAdd is True, adds a new cooling coil to the TPD system passed in. Otherwise treats obj
    ''' as an existing coil to update. After writing, it stores the TPD GUID and object on this
    ''' component.
    ''' </summary>
    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
		Dim cc As TPD.CoolingCoil
		If bAdd = True Then
			cc = CType(obj, TPD.System).AddCoolingCoil
		Else
			cc = CType(obj, TPD.CoolingCoil)
			Dim s As TPD.System = cc.GetSystem
		End If
		If Not (CoolGroup Is Nothing) Then cc.SetCoolingGroup(CoolGroup.TPDObject)
        ' Matches exactly when DutyField is -1, because the getter then returns this same label.
        If Duty = RM.GetString("LBL_Sized") Then
            cc.Duty.Type = TPD.tpdSizedVariable.SI_Sized
            ' Under LCUKBR the size fraction is not written, so TPD keeps its own value.
            If Not LCUKBR() Then cc.Duty.SizeFraction = SizeFractionField
            If Not DesignCondition Is Nothing Then cc.Duty.AddDesignCondition(CType(DesignCondition.TPDObject, TPD.DesignConditionLoad))
        Else
            cc.Duty.Type = TPD.tpdSizedVariable.SI_Specified
            ' Here DutyField is a specified number rather than -1, since a -1 would have produced
            ' the sized label above.
            cc.Duty.Value = (DutyField)
        End If
        cc.BypassFactor.Value = (BypassFactor)
        Me.GUID = cc.GUID
        TPDObject = cc
        Return cc
    End Function

    ''' <summary>
    ''' Follows the same steps as Export but targets a DX coil, links the refrigerant group instead
    ''' of the cooling group, and writes the duty to CoolingDuty. Heating is always written as a
    ''' specified duty of 0 with a heating setpoint of -50.
    ''' </summary>
    Function ExportDXCoolingCoil(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim cc As TPD.DXCoil
        If bAdd = True Then
            cc = CType(obj, TPD.System).AddDXCoil
        Else
            cc = CType(obj, TPD.DXCoil)
            Dim s As TPD.System = cc.GetSystem
        End If
        If Not (RefrigerantGroup Is Nothing) Then cc.SetRefrigerantGroup(RefrigerantGroup.TPDObject)

        If Duty = RM.GetString("LBL_Sized") Then
            cc.CoolingDuty.Type = TPD.tpdSizedVariable.SI_Sized
            If Not LCUKBR() Then cc.CoolingDuty.SizeFraction = SizeFractionField
            If Not DesignCondition Is Nothing Then cc.CoolingDuty.AddDesignCondition(CType(DesignCondition.TPDObject, TPD.DesignConditionLoad))
        Else
            cc.CoolingDuty.Type = TPD.tpdSizedVariable.SI_Specified
            cc.CoolingDuty.Value = (DutyField)
        End If

        cc.HeatingDuty.Type = TPD.tpdSizedVariable.SI_Specified
        cc.HeatingDuty.Value = (0)
        cc.HeatingSetpoint.Value = -50
        cc.BypassFactor.Value = (BypassFactor)
        Me.GUID = cc.GUID
        TPDObject = cc
        Return cc
    End Function


    ''' <summary>
    ''' These three subs set the link fields without any property logic. Serialise passes them to
    ''' SerialiseIndex for the refrigerant group, cool group and design condition.
    ''' </summary>
    Sub SetDesignCondition(ByVal y As DesignCondition)
		Me.designConditionField = y
	End Sub

    Sub SetRefGroup(ByVal y As RefGroup)
		Me.RefGroupField = y
	End Sub

	Sub SetCoolGroup(ByVal y As CoolGroup)
		Me.CoolGroupField = y
	End Sub

    ''' <summary>
    ''' Writes the base data first, then this coil's fields. Links are stored by their position in
    ''' the plantroom lists, so ParentObject.Project.Plantroom must be reachable when this runs.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
		MyBase.Serialise(node)

		node.Serialise("BypassFactor", BypassFactorField)
		node.Serialise("Duty", DutyField)
		node.Serialise("DeltaT", DeltaTField)
		node.Serialise("SizeFraction", SizeFractionField)
		node.Serialise("DehumDewpoint", DehumDewpointField)
		node.SerialiseIndex(Of RefGroup)("RefGroup", ParentObject.Project.Plantroom.RefrigerantGroups, RefGroupField, AddressOf SetRefGroup)
		node.SerialiseIndex(Of CoolGroup)("CoolGroup", ParentObject.Project.Plantroom.CoolGroups, CoolGroupField, AddressOf SetCoolGroup)
		node.SerialiseIndex(Of DesignCondition)("designCondition", ParentObject.Project.Plantroom.DesignConditions, designConditionField, AddressOf SetDesignCondition)
		node.Serialise("HasSetpoint", HasSetpointField)
		node.Serialise("HasDehumDewpoint", HasDehumDewpointField)
	End Sub
End Class
