' Models a cooling coil whose settings are edited as text in a property grid and written into a
' TPD system. Each numeric setting lives in a private field and is exposed twice: a hidden Double
' property for code, and a displayed string property that converts through Converter with a fixed
' quantity code. Duty uses -1 to mean sized. Duty, DutyValue, Export and ExportDXCoolingCoil all
' test for that value. Export writes a standard cooling coil and ExportDXCoolingCoil writes a DX
' coil from the same fields; both record the exported object's GUID and keep the object in
' TPDObject.
Option Strict Off

Imports System.ComponentModel
Imports System.Drawing.Design


Public Class compCoolCoil : Inherits compBase
    Private BypassFactorField As Double = 0.1

    ''' <summary>
    ''' -1 means the duty is sized; any other value is an input duty written as is on export.
    ''' </summary>
    Private DutyField As Double = -1
    Private DeltaTField As Double = 8
    Private SizeFractionField As Double = 1
    Private DehumDewpointField As Double = 13

    Private RefGroupField As RefGroup = Nothing
    Private CoolGroupField As CoolGroup = Nothing
    Private designConditionField As DesignCondition = Nothing
    Private HasSetpointField As Boolean = False
    Private HasDehumDewpointField As Boolean = False

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()
        Init()
    End Sub

    Public Sub New(ByVal sys As HVACBase)
        MyBase.New()
        ParentObject = sys
        Init()
    End Sub

    Protected Overrides Sub Init()
        ' The default name is the resource string, so it is looked up at construction rather than
        ' stored as a literal.
        Name = rm.GetString("LBL_CoolingCoil")
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.CoolCoil
        End Get
    End Property

    <Browsable(False)>
    Public Property HasSetpoint() As Boolean
        Get
            Return HasSetpointField
        End Get
        Set(bNew As Boolean)
            HasSetpointField = bNew
        End Set
    End Property

    <Browsable(False)>
    Public Overridable Property HasDehumDewpoint() As Boolean
        Get
            Return HasDehumDewpointField
        End Get
        Set(bNew As Boolean)
            HasDehumDewpointField = bNew
        End Set
    End Property

    <Browsable(False)>
    Public Property DeltaT() As Double
        Get
            Return DeltaTField
        End Get
        Set(dNew As Double)
            DeltaTField = dNew
        End Set
    End Property
    <OurDisplayName("LBL_DeltaT")>
    Public Property DeltaTConv() As String
        Get
            ' Getter and setter pass the same quantity code, with the trailing arguments in
            ' mirrored order, so the field holds whatever Converter parses from the displayed
            ' text.
            Return Converter.GetStringByValue(DeltaTField, 22, 0, -1)
        End Get
        Set(sNew As String)
            Dim d As Double = Converter.GetValueByString(sNew, 22, -1, 0)
            DeltaTField = d
        End Set
    End Property

    <Browsable(False)>
    Public Property BypassFactor() As Double
        Get
            Return BypassFactorField
        End Get
        Set(dNew As Double)
            BypassFactorField = dNew
        End Set
    End Property
    <OurDisplayName("LBL_BypassFactor")>
    Public Property BypassFactorConv() As String
        Get
            Return Converter.GetStringByValue(BypassFactorField, 201, 0, -1)
        End Get
        Set(sNew As String)
            Dim d As Double = Converter.GetValueByString(sNew, 201, -1, 0)
            BypassFactorField = d
        End Set
    End Property

    <Browsable(False)>
    Public Property DehumDewpoint() As Double
        Get
            Return DehumDewpointField
        End Get
        Set(dNew As Double)
            DehumDewpointField = dNew
        End Set
    End Property
    <OurDisplayName("LBL_DehumDewpoint")>
    Public Property DehumDewpointConv() As String
        Get
            Return Converter.GetStringByValue(DehumDewpointField, 21, 0, -1)
        End Get
        Set(sNew As String)
            Dim d As Double = Converter.GetValueByString(sNew, 21, -1, 0)
            DehumDewpointField = d
        End Set
    End Property

    <OurDisplayName("LBL_Duty"), Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property Duty() As String
        Get
            Dim rtnval As String = ""
            ' The sized value is shown as the localized sized label rather than a number, which is
            ' what both export methods compare against.
            If DutyField = -1 Then
                rtnval = rm.GetString("LBL_Sized")
            Else
                rtnval = Converter.GetStringByValue(DutyField, 51, 0, -1)
            End If
            Return rtnval
        End Get
        Set(sNew As String)
            ' The outcome depends on the launch client. Under Systems or NPOStudio, the sized
            ' label stores -1, the value label stores a starting duty of 5000, and any other text
            ' is parsed. Under UKBRStudio, the duty is forced to sized whatever is typed. Under
            ' any other client, the field is left unchanged.
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio    'systems
                    If sNew = rm.GetString("LBL_Sized") Then
                        DutyField = -1
                    ElseIf sNew = rm.GetString("LBL_Value") Then
                        DutyField = 5000
                    Else
                        DutyField = Converter.GetValueByString(sNew, 51, -1, 0)
                    End If
                Case tpdxEnums.LaunchClientType.UKBRStudio
                    DutyField = -1
            End Select
        End Set
    End Property

    <Browsable(False)>
    Public ReadOnly Property DutyValue() As Double
        Get
            Dim rtnval As Double
            ' Returns 0 for a sized duty so callers always get a number, e.g. -1 gives 0 and 5000
            ' gives 5000.
            If DutyField = -1 Then
                rtnval = 0
            Else
                rtnval = DutyField
            End If

            Return rtnval
        End Get
    End Property

    <Browsable(False)>
    Public Property SizeFraction() As Double
        Get
            Return SizeFractionField
        End Get
        Set(dNew As Double)
            SizeFractionField = dNew
        End Set
    End Property
    <OurDisplayName("LBL_SizeFraction")>
    Public Property SizeFractionEx() As String
        Get
            Return Converter.GetStringByValue(SizeFractionField, 213, 0, -1)
        End Get
        Set(s As String)
            SizeFractionField = Converter.GetValueByString(s, 213, -1, 0)
        End Set
    End Property

    <Browsable(False)>
    Public Property CoolGroup() As CoolGroup
        Get
            Return CoolGroupField
        End Get
        Set(y As CoolGroup)
            CoolGroupField = y
            ' Under UKBRStudio the group is also linked on the parent system's regs object, so
            ' ParentObject must already be set and its RegsObject must be a BRUKL_System or the
            ' cast fails. Setting Nothing clears that link.
            If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                If Not y Is Nothing Then
                    CType(ParentObject.RegsObject, BRUKL_System).BRUKL_CoolCirc = CType(y.RegsObject, BRUKL_CoolCirc)
                Else
                    CType(ParentObject.RegsObject, BRUKL_System).BRUKL_CoolCirc = Nothing
                End If
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property RefrigerantGroup() As RefGroup
        Get
            Return RefGroupField
        End Get
        Set(y As RefGroup)
            RefGroupField = y
        End Set
    End Property
    <Browsable(False)>
    Public Property DesignCondition() As DesignCondition
        Get
            Return designConditionField
        End Get
        Set(y As DesignCondition)
            designConditionField = y
        End Set
    End Property
    Public Overrides Function Clone(ByVal sys As HVACBase, ByVal srcs As Dictionary(Of FuelSource, FuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        ' The clone is built with the parameterless constructor and filled through properties.
        ' Duty is copied as its display string, so it passes through the Duty setter's
        ' launch-client rules again.
        Dim newcomp As compCoolCoil = New compCoolCoil()
        newcomp.BypassFactor = BypassFactor
        newcomp.GroupType = GroupType
        newcomp.Duty = Duty
        newcomp.GUID = GUID
        newcomp.Name = Name
        newcomp.HasSetpoint = HasSetpoint
        newcomp.DeltaT = DeltaT
        ' ParentObject is assigned before CoolGroup is set below, because the CoolGroup setter
        ' reads ParentObject under UKBRStudio.
        newcomp.ParentObject = sys

        newcomp.HasDehumDewpoint = HasDehumDewpoint
        newcomp.DehumDewpoint = DehumDewpoint
        newcomp.SizeFraction = SizeFraction

        ' References are replaced with their counterparts from the supplied maps; a reference
        ' missing from its map makes the Dictionary indexer throw KeyNotFoundException.
        If DesignCondition IsNot Nothing And (Not dcs Is Nothing) Then
            newcomp.DesignCondition = dcs(Me.DesignCondition)
        End If
        If CoolGroup IsNot Nothing And (Not grps Is Nothing) Then
            newcomp.CoolGroup = CType(grps(Me.CoolGroup), CoolGroup)
        End If
        If RefrigerantGroup IsNot Nothing And (Not grps Is Nothing) Then
            newcomp.RefrigerantGroup = CType(grps(Me.RefrigerantGroup), RefGroup)
        End If

        Return newcomp
    End Function

    Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim ccCoil As TPD.CoolingCoil

        ' With bAdd, obj is the system and a new coil is added to it; otherwise obj is an existing
        ' coil that is updated in place.
        If (bAdd) Then
            ccCoil = CType(obj, TPD.System).AddCoolingCoil()
        Else
            ccCoil = CType(obj, TPD.CoolingCoil)
            Dim tpdSys As TPD.System = ccCoil.GetSystem()
        End If

        If CoolGroup IsNot Nothing Then
            ccCoil.SetCoolingGroup(CoolGroup.TPDObject)
        End If

        ' Comparing the display string to the sized label is equivalent to DutyField being -1. The
        ' size fraction is written only outside UKBRStudio, and the design condition is attached
        ' only when the duty is sized.
        If Duty = rm.GetString("LBL_Sized") Then
            ccCoil.Duty.Type = TPD.tpdSizedVariable.tpdVariableSize
            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                ccCoil.Duty.SizeFraction = SizeFractionField
            End If

            If DesignCondition IsNot Nothing Then
                ccCoil.Duty.AddDesignCondition(DesignCondition.TPDObject)
            End If
        Else
            ' For an input duty, the raw stored value is written, not the formatted string.
            ccCoil.Duty.Type = TPD.tpdSizedVariable.tpdVariableInput
            ccCoil.Duty.Value = DutyField
        End If

        ccCoil.BypassFactor.Value = BypassFactor

        ' The component takes the exported object's GUID and keeps the object, just as this method
        ' reads CoolGroup.TPDObject and DesignCondition.TPDObject from other exported objects.
        GUID = ccCoil.GUID
        Me.TPDObject = ccCoil

        Return ccCoil
    End Function

    'For DX Cooling Coil.  Housed in compCoolCoil.
    Public Function ExportDXCoolingCoil(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        ' This is the DX counterpart of Export. It uses RefrigerantGroup instead of CoolGroup and
        ' CoolingDuty instead of Duty, and is not an override, so the caller chooses it
        ' explicitly.
        Dim DXCoil As TPD.DXCoil

        If (bAdd) Then
            DXCoil = CType(obj, TPD.System).AddDXCoil()
        Else
            DXCoil = CType(obj, TPD.DXCoil)
            Dim tpdSys As TPD.System = DXCoil.GetSystem()
        End If

        If RefrigerantGroup IsNot Nothing Then
            DXCoil.SetRefrigerantGroup(RefrigerantGroup.TPDObject)
        End If

        If Duty = rm.GetString("LBL_Sized") Then
            DXCoil.CoolingDuty.Type = TPD.tpdSizedVariable.tpdVariableSize
            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                DXCoil.CoolingDuty.SizeFraction = SizeFractionField
            End If

            If DesignCondition IsNot Nothing Then
                DXCoil.CoolingDuty.AddDesignCondition(DesignCondition.TPDObject)
            End If
        Else
            DXCoil.CoolingDuty.Type = TPD.tpdSizedVariable.tpdVariableInput
            DXCoil.CoolingDuty.Value = DutyField
        End If

        'Heating properties are not supported in TasSE, but necessary for initialisation of DXC
        DXCoil.HeatingDuty.Type = TPD.tpdSizedVariable.tpdVariableInput
        DXCoil.HeatingDuty.Value = 0
        DXCoil.HeatingSetpoint.Value = -50

        DXCoil.BypassFactor.Value = BypassFactor

        GUID = DXCoil.GUID
        Me.TPDObject = DXCoil

        Return DXCoil
    End Function

    ''' <summary>
    ''' These setters assign the field without the CoolGroup property's regs-object side effect;
    ''' Serialise passes them as callbacks to SerialiseIndex.
    ''' </summary>
    Sub SetDesignCondition(ByVal y As DesignCondition)
        designConditionField = y
    End Sub

    Sub SetRefGroup(ByVal y As RefGroup)
        RefGroupField = y
    End Sub

    Sub SetCoolGroup(ByVal y As CoolGroup)
        CoolGroupField = y
    End Sub
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("BypassFactor", BypassFactorField)
        ' The raw field is stored, so a sized duty is persisted as -1 rather than as the label.
        node.Serialise("Duty", DutyField)
        node.Serialise("DeltaT", DeltaTField)
        node.Serialise("SizeFraction", SizeFractionField)
        node.Serialise("DehumDewpoint", DehumDewpointField)

        ' References are written through SerialiseIndex against the matching plantroom
        ' collections, each paired with the setter that assigns the field.
        node.SerialiseIndex("RefGroup", theProject.Plantroom.RefrigerantGroups, RefGroupField, AddressOf SetRefGroup)
        node.SerialiseIndex("CoolGroup", theProject.Plantroom.CoolGroups, CoolGroupField, AddressOf SetCoolGroup)
        node.SerialiseIndex("designCondition", theProject.Plantroom.DesignConditions, designConditionField, AddressOf SetDesignCondition)

        node.Serialise("HasSetpoint", HasSetpointField)
        node.Serialise("HasDehumDewpoint", HasDehumDewpointField)
    End Sub
End Class
