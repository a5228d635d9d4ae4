' Models a heating coil in an HVAC system, holding its duty, setpoint, temperature rise, size
' fraction, design condition and links to heating, refrigerant, fuel and electrical groups.
' Editable values go through string properties that convert display text to and from the double
' backing fields, and a duty of -1 marks the coil as sized rather than fixed. Clone copies the
' state onto a new coil and remaps its group and design condition references through lookup
' dictionaries. Export or ExportDXHeatingCoil writes the state into a TPD HeatingCoil or DXCoil
' and keeps that object as TPDObject, which getHeatingDemandFromHeatingCoil later reads results
' from. Serialise writes the fields, and it writes group references as indices into the plantroom
' collections.
Imports System.ComponentModel

Public Class compHeatCoil
    Inherits sysCompBase

#Region " Properties "

    ''' <summary>
    ''' A value of -1 means the duty is sized; any other value is a fixed power. Init replaces this
    ''' 0 default with -1, so a new coil starts as sized.
    ''' </summary>
    Protected DutyField As Double = 0
    Private DeltaTField As Double = 8
    Private TargetTempField As Double = 15 ' Changed from 35
    Private HeatingGroupField As HeatGroup = Nothing
    Private RefGroupField As RefGroup = Nothing
    Private FuelGroupField As FuelGroup = Nothing
    Private ElecGroupField As ElecGroup = Nothing
    ''' <summary>
    ''' Exported only when the duty is sized and the client is not UKBR.
    ''' </summary>
    Private SizeFractionField As Double = 1
    Private designConditionField As DesignCondition = Nothing
    ''' <summary>
    ''' HasTargetTempField decides whether TargetTemp is written as the exported setpoint.
    ''' HasSetpointField is stored and cloned, but neither export method here reads it.
    ''' </summary>
    Private HasSetpointField As Boolean = False
    Private HasTargetTempField As Boolean = False

#End Region

#Region " Constructors "

    Sub New(ByVal sys As HVACBase)
        MyBase.New(sys)
        ' Init runs after the base constructor, so the name and the sized duty it sets override
        ' the field defaults.
        Init()

    End Sub

#End Region

#Region " Methods "

    Protected Overrides Sub Init()
        Name = RM.GetString("LBL_HeatingCoil")
        DutyField = -1  'sized by default
    End Sub

    ''' <summary>
    ''' Only the Notional type changes anything, and it only resets the duty to sized. Any other
    ''' type leaves the coil unchanged.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        Select Case type
            Case tpdxEnums.InitType.Notional
                DutyField = -1
        End Select
    End Sub


    <Browsable(False)> _
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.HeatCoil
        End Get
    End Property

    <Browsable(False)> _
    Public Overridable Property HasSetpoint() As Boolean
        Get
            Return HasSetpointField
        End Get
        Set(ByVal Value As Boolean)
            HasSetpointField = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overridable Property HasTargetTemp() As Boolean
        Get
            Return HasTargetTempField
        End Get
        Set(ByVal Value As Boolean)
            HasTargetTempField = Value
        End Set
    End Property


    <Browsable(False)> _
    Public Property DeltaT() As Double
        Get
            Return DeltaTField
        End Get
        Set(ByVal Value As Double)
            DeltaTField = Value
        End Set
    End Property
    <OurDisplayName("LBL_DeltaT")> _
    Public Property DeltaTConv() As String
        Get
            ' The temperature rise uses the Temperature dimension, while TargetTempConv uses
            ' DryBulbTemp.
            Return Converter.GetStringByValue(DeltaTField, TasConv.Dimensions.Temperature, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double = Converter.GetValueByString(Value, TasConv.Dimensions.Temperature, -1, 0)
            DeltaTField = v
        End Set
    End Property

    <Browsable(False)> _
    Public Property TargetTemp() As Double
        Get
            Return TargetTempField
        End Get
        Set(ByVal Value As Double)
            TargetTempField = Value
        End Set
    End Property
    <OurDisplayName("LBL_Setpoint")> _
    Public Property TargetTempConv() As String
        Get
            Return Converter.GetStringByValue(TargetTempField, TasConv.Dimensions.DryBulbTemp, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim v As Double = Converter.GetValueByString(Value, TasConv.Dimensions.DryBulbTemp, -1, 0)
            TargetTempField = v
        End Set
    End Property

    <OurDisplayName("LBL_Duty")> _
    <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Duty() As String
        Get
            ' Returns the localized sized label when DutyField is -1, and otherwise the power as
            ' converted text. Both export methods compare this text with the label to choose
            ' between a sized duty and a fixed value.
            Dim strDuty As String = ""
            If DutyField = -1 Then
                strDuty = RM.GetString("LBL_Sized")
            Else
                strDuty = Converter.GetStringByValue(DutyField, TasConv.Dimensions.Power, 0, -1)
            End If
            Return strDuty
        End Get
        Set(ByVal Value As String)
            ' The result depends on the launch client. In Systems and NPOStudio, the sized label
            ' sets -1, the value label sets a starting fixed duty of 5000, and any other text is
            ' parsed as power. In UKBR Studio every input forces the duty to sized. For other
            ' clients the assignment is ignored.
            Select Case LaunchClient
                Case LaunchClientType.Systems, LaunchClientType.NPOStudio
                    If Value = RM.GetString("LBL_Sized") Then
                        DutyField = -1
                    ElseIf Value = RM.GetString("LBL_Value") Then
                        DutyField = 5000
                    Else
                        ' If the parsed power is exactly -1, the duty reads back as sized.
                        DutyField = Converter.GetValueByString(Value, TasConv.Dimensions.Power, -1, 0)
                    End If
                Case LaunchClientType.UKBRStudio
                    DutyField = -1
            End Select
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property DutyValue() As Double
        Get
            ' Sized duty is reported as 0, so callers get 0 for DutyField -1 and 2500 for 2500. A
            ' sized duty cannot be told apart from a zero duty here.
            Dim duty As Double = If(DutyField = -1, 0, DutyField)
            Return duty
        End Get
    End Property

    <Browsable(False)> _
    Public Property HeatingGroup() As HeatGroup
        Get
            Return HeatingGroupField
        End Get
        Set(ByVal Value As HeatGroup)
            ' In UKBR, the link is also mirrored onto the parent's BRUKL_System as its
            ' BRUKL_HeatCirc, or cleared when Value is Nothing. SetHeatingGroup assigns the field
            ' without this mirroring.
            HeatingGroupField = Value
            If LCUKBR() Then
                If Value IsNot Nothing Then
                    CType(ParentObject.RegsObject, BRUKL_System).BRUKL_HeatCirc = CType(Value.RegsObject, BRUKL_HeatCirc)
                Else
                    CType(ParentObject.RegsObject, BRUKL_System).BRUKL_HeatCirc = Nothing
                End If
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property RefrigerantGroup() As RefGroup
        Get
            Return RefGroupField
        End Get
        Set(ByVal Value As RefGroup)
            RefGroupField = Value
        End Set
    End Property


    <Browsable(False)> _
    Public Property FuelGroup() As FuelGroup
        Get
            Return FuelGroupField
        End Get
        Set(ByVal Value As FuelGroup)
            FuelGroupField = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property ElecGroup() As ElecGroup
        Get
            Return ElecGroupField
        End Get
        Set(ByVal Value As ElecGroup)
            ElecGroupField = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property SizeFraction() As Double
        Get
            Return SizeFractionField
        End Get
        Set(value As Double)
            SizeFractionField = value
        End Set
    End Property

    <OurDisplayName("LBL_SizeFraction")> _
    Public Property SizeFractionEx() As String
        Get
            Return Converter.GetStringByValue(SizeFractionField, TasConv.Dimensions.PercentNoValue, 0, -1)
        End Get
        Set(ByVal Value As String)
            SizeFractionField = Converter.GetValueByString(Value, TasConv.Dimensions.PercentNoValue, -1, 0)
        End Set
    End Property

    <Browsable(False)> _
    Public Property DesignCondition() As DesignCondition
        Get
            Return designConditionField
        End Get
        Set(ByVal value As DesignCondition)
            designConditionField = value
        End Set
    End Property


    Public Overrides Function Clone(ByVal sys As HVACBase, _
                            ByVal dcs As Dictionary(Of DesignCondition, DesignCondition), _
                            ByVal circs As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim c As compHeatCoil = New compHeatCoil(sys)
        c.GroupType = GroupType
        ' The duty field is copied, then set again through its display text and the Duty setter,
        ' so the LaunchClient rules apply to the copy. In UKBR Studio the clone is always sized.
        c.DutyField = DutyField
        c.Duty = Duty
        c.GUID = GUID
        c.Name = Name
        c.HasSetpoint = HasSetpoint()
        c.HasTargetTemp = HasTargetTemp()
        c.TargetTemp = TargetTemp
        c.DeltaT = DeltaT
        c.SizeFraction = SizeFraction
        ' The dictionary indexer throws when a key is missing. Only the fuel group is checked with
        ' ContainsKey, so an unmapped fuel group is simply left as Nothing on the clone.
        If DesignCondition IsNot Nothing AndAlso dcs IsNot Nothing Then
            c.DesignCondition = dcs(DesignCondition)
        End If

        If HeatingGroup IsNot Nothing AndAlso circs IsNot Nothing Then
            ' Assigned through the property so the UKBR mirroring also runs against the clone's
            ' parent.
            c.HeatingGroup = CType(circs(HeatingGroup), HeatGroup)
        End If
        If RefrigerantGroup IsNot Nothing AndAlso circs IsNot Nothing Then
            c.RefrigerantGroup = CType(circs(RefrigerantGroup), RefGroup)
        End If
        If ElecGroup IsNot Nothing AndAlso circs IsNot Nothing Then
            c.ElecGroup = CType(circs(ElecGroup), ElecGroup)
        End If
        If FuelGroup IsNot Nothing AndAlso circs IsNot Nothing AndAlso circs.ContainsKey(FuelGroup) Then
            c.FuelGroup = CType(circs(FuelGroup), FuelGroup)
        End If
        Return c
    End Function

    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim comp As TPD.HeatingCoil

        ' When bAdd is True, obj must be a TPD.System and a new coil is added to it. Otherwise obj
        ' must be the existing TPD.HeatingCoil to update.
        If bAdd Then comp = CType(obj, TPD.System).AddHeatingCoil Else comp = CType(obj, TPD.HeatingCoil)

        If HasTargetTemp Then
            comp.Setpoint.Value = TargetTemp
        End If

        ' A group is linked only when one is set. No call is made for a missing group.
        If ElecGroup IsNot Nothing Then comp.SetElectricalGroup1(ElecGroup.TPDObject)
        If FuelGroup IsNot Nothing Then comp.SetFuelGroup(FuelGroup.TPDObject)
        If HeatingGroup IsNot Nothing Then comp.SetHeatingGroup(HeatingGroup.TPDObject)

        If Duty = RM.GetString("LBL_Sized") Then
            comp.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
            ' For UKBR the size fraction is not written, so the TPD coil keeps whatever value it
            ' already has.
            If Not LCUKBR() Then      'BREXCLUSIVE
                comp.Duty.SizeFraction = SizeFractionField
            End If
            ' A design condition is attached only to a sized duty. A fixed duty ignores it.
            If DesignCondition IsNot Nothing Then
                comp.Duty.AddDesignCondition(DirectCast(DesignCondition.TPDObject, TPD.DesignConditionLoad))
            End If
        Else
            comp.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
            comp.Duty.Value = DutyField
        End If

        ' The coil's GUID and TPDObject come from the exported object, and
        ' getHeatingDemandFromHeatingCoil later reads results from it.
        Me.GUID = comp.GUID
        Me.TPDObject = comp
        Return comp
    End Function

    ' Export this heating coil as an HVACio DX heating coil
    Public Overridable Function ExportDXHeatingCoil(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        ' The DX export links only the refrigerant group. The electrical, fuel and heating groups
        ' are not written to a DXCoil.
        Dim comp As TPD.DXCoil
        If bAdd Then comp = CType(obj, TPD.System).AddDXCoil Else comp = CType(obj, TPD.DXCoil)
        If HasTargetTemp Then
            comp.HeatingSetpoint.Value = TargetTemp
        End If

        If RefrigerantGroup IsNot Nothing Then comp.SetRefrigerantGroup(RefrigerantGroup.TPDObject)

        If Duty = RM.GetString("LBL_Sized") Then
            comp.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
            If Not LCUKBR() Then      'BREXCLUSIVE
                comp.HeatingDuty.SizeFraction = SizeFractionField
            End If
            If DesignCondition IsNot Nothing Then
                comp.HeatingDuty.AddDesignCondition(DirectCast(DesignCondition.TPDObject, TPD.DesignConditionLoad))
            End If
        Else
            comp.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
            comp.HeatingDuty.Value = DutyField
        End If

        ' The cooling duty is fixed at 0, so the DX coil carries heating duty only.
        comp.CoolingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
        comp.CoolingDuty.Value = 0

        ' Data not applicable for heating coil but were marked mandatory and causing errors
        comp.CoolingSetpoint.Value = 150 ' change from 8 to 150

        Me.GUID = comp.GUID
        Me.TPDObject = comp
        Return comp
    End Function

    ''' <summary>
    ''' These Set methods assign fields directly, skipping the UKBR mirroring in the HeatingGroup
    ''' property. Serialise passes them to SerialiseIndex along with each reference.
    ''' </summary>
    Public Sub SetDesignCondition(ByVal y As DesignCondition)
        designConditionField = y
    End Sub
    Public Sub SetHeatingGroup(ByVal y As HeatGroup)
        HeatingGroupField = y
    End Sub
    Public Sub SetRefGroup(ByVal y As RefGroup)
        RefGroupField = y
    End Sub
    Public Sub SetFuelGroup(ByVal y As FuelGroup)
        FuelGroupField = y
    End Sub
    Public Sub SetElecGroup(ByVal y As ElecGroup)
        ElecGroupField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)

        ' Children
        ' ----------------------------------------------------------------------
        MyBase.Serialise(node)

        ' Attributes
        ' ----------------------------------------------------------------------
        node.Serialise("Duty", DutyField)
        ' Values are written raw, so a sized duty is stored as -1.
        node.Serialise("DeltaT", DeltaTField)
        node.Serialise("TargetTemp", TargetTempField)

        ' Each group reference is written against its plantroom collection, and the matching Set
        ' method is passed with it.
        node.SerialiseIndex(Of HeatGroup)("HeatingGroup", ParentObject.Project.Plantroom.HeatGroups, HeatingGroupField, AddressOf SetHeatingGroup)
        node.SerialiseIndex(Of RefGroup)("RefGroup", ParentObject.Project.Plantroom.RefrigerantGroups, RefGroupField, AddressOf SetRefGroup)
        node.SerialiseIndex(Of FuelGroup)("FuelGroup", ParentObject.Project.Plantroom.FuelGroups, FuelGroupField, AddressOf SetFuelGroup)
        node.SerialiseIndex(Of ElecGroup)("ElecGroup", ParentObject.Project.Plantroom.ElectricGroups, ElecGroupField, AddressOf SetElecGroup)

        node.Serialise("SizeFraction", SizeFractionField)
        ' The design condition is referenced within the plantroom's DesignConditions collection in
        ' the same way as the groups.
        node.SerialiseIndex(Of DesignCondition)("designCondition", ParentObject.Project.Plantroom.DesignConditions, designConditionField, AddressOf SetDesignCondition)

        node.Serialise("HasSetpoint", HasSetpointField)
        node.Serialise("HasTargetTemp", HasTargetTempField)

    End Sub

    ''' <summary>
    ''' Needs a prior Export so that TPDObject is a TPD.HeatingCoil. If TPDObject is Nothing or a
    ''' DXCoil, TryCast yields Nothing and the call fails. Any failure is rethrown as a new
    ''' exception naming the coil, without the original exception attached.
    ''' </summary>
    Public Function getHeatingDemandFromHeatingCoil() As Array
        Try
            ' ResultsPeriod = Month
            ' CombinerType = TPD.tpdCombinerType.tpdCombinerTypeSum
            ' SystemTimeStep = 9
            ' Environmental Criterion = 1 (This value represents all heating spaces in the zone)
            ' Sequence = 12 (This value is exporting monthly data for Jan to Dec in decimal)
            Return TryCast(TPDObject, TPD.HeatingCoil).getResultsData(TPD.tpdResultsPeriod.tpdResultsMonth, TPD.tpdCombinerType.tpdCombinerTypeSum, 9, 1, 12)
        Catch e As Exception
            ' Exception can get thrown if data is not yet available e.g. after export of data in TPDX only without calc
            Throw New Exception(String.Format("Results data could not be extracted for the heating coil in {0}.", Name))
        End Try

    End Function

#End Region
End Class
