' Models a chilled beam zone component whose settings are edited in a property grid, cloned into
' another system, exported to a TPD.ChilledBeam and saved or loaded through XmlWrapper. Cooling
' and heating duties are stored as doubles where -1 means sized. They are shown and entered as
' localised strings through the converter. The integer type code sets the facade position on
' export and decides whether any heating duty, heating group or heating design condition is sent.
' Group and design-condition references are remapped through dictionaries when cloning and passed
' to SerialiseIndex with the plantroom lists when serialising.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Public Class compChilledBeam
    Inherits compBase

    ''' <summary>
    ''' Type code as mapped by the Type property: 0 passive, 1 active, 2 active with heating. Only
    ''' code 2 exports heating data.
    ''' </summary>
    Private typeField As Integer = 0
    Private inductionRatioField As Double = 4.5
    Private BypassFactorField As Double = 0.1
    ''' <summary>
    ''' -1 marks the cooling duty as sized. Any other value is a fixed duty that Export sends as a
    ''' constant.
    ''' </summary>
    Private DutyField As Double = -1
    ''' <summary>
    ''' Applied to a sized cooling duty on export, except when the launch client is UKBRStudio.
    ''' </summary>
    Private sizeFractionField As Double = 1
    Private CoolGroupField As CoolGroup = Nothing
    Private designConditionField As DesignCondition = Nothing
    ''' <summary>
    ''' Same -1 sized convention as DutyField, but Export reads it only when typeField is 2.
    ''' </summary>
    Private HeatingDutyField As Double = -1
    Private HeatingSizeFractionField As Double = 1
    Private HeatingGroupField As HeatGroup = Nothing
    Private HeatingDesignConditionField As DesignCondition = Nothing
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        Init()
    End Sub

    Public Sub New(ByVal sys As HVACBase)
        Me.ParentObject = sys
        Init()
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.ChilledBeam
        End Get
    End Property
    <OurDisplayName("LBL_Type")>
    <Editor(GetType(ChilledBeamTypeCombo), GetType(UITypeEditor))>
    Public Property Type() As String
        Get
            ' A code outside 0 to 2 produces an empty string.
            Dim descr As String = ""
            Select Case Me.typeField
                Case 1
                    descr = rm.GetString("LBL_Active")
                Case 0
                    descr = rm.GetString("LBL_Passive")
                Case 2
                    descr = rm.GetString("LBL_ActiveWithHeating")
            End Select
            Return descr
        End Get
        Set(ByVal value As String)
            ' The value is matched against the localised labels, so an unrecognised string leaves
            ' typeField unchanged, yet Init still runs afterwards.
            Select Case value
                Case rm.GetString("LBL_Active")
                    Me.typeField = 1
                Case rm.GetString("LBL_Passive")
                    Me.typeField = 0
                Case rm.GetString("LBL_ActiveWithHeating")
                    Me.typeField = 2
            End Select
            Init()
        End Set
    End Property
    <OurDisplayName("LBL_InductionRatio")>
    Public Property InductionRatio() As Double
        Get
            Return Me.inductionRatioField
        End Get
        Set(ByVal value As Double)
            Me.inductionRatioField = value
            Init()
        End Set
    End Property
    <Browsable(False)>
    Public Property BypassFactor() As Double
        Get
            Return Me.BypassFactorField
        End Get
        Set(ByVal value As Double)
            Me.BypassFactorField = value
        End Set
    End Property
    <OurDisplayName("LBL_BypassFactor")>
    Public Property BypassFactorConv() As String
        Get
            ' Converter code 201 turns the stored fraction into display text, and the setter
            ' parses it back with the same code.
            Return tpdxGlobals.Converter.GetStringByValue(Me.BypassFactorField, 201, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim dVal As Double = tpdxGlobals.Converter.GetValueByString(value, 201, -1, 0)
            Me.BypassFactorField = dVal
        End Set
    End Property

    <OurDisplayName("LBL_Duty")>
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property Duty() As String
        Get
            Dim cDescr As String = ""

            ' The -1 sized marker is shown as the localised Sized label instead of a number.
            If Me.DutyField = -1 Then
                cDescr = rm.GetString("LBL_Sized")
            Else
                cDescr = tpdxGlobals.Converter.GetStringByValue(DutyField, 51, 0, -1)
            End If

            Return cDescr

        End Get
        Set(ByVal value As String)

            ' Only Systems and NPOStudio clients accept a typed duty. UKBRStudio always forces
            ' sizing, and any other client leaves DutyField unchanged.
            Select Case tpdxGlobals.LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio


                    If value = rm.GetString("LBL_Sized") Then
                        Me.DutyField = -1
                    ElseIf value = rm.GetString("LBL_Value") Then
                        ' Picking the Value label turns a sized duty into a fixed one with a
                        ' starting value of 5000.
                        Me.DutyField = 5000
                    Else
                        Me.DutyField = tpdxGlobals.Converter.GetValueByString(value, 51, -1, 0)
                    End If

                Case tpdxEnums.LaunchClientType.UKBRStudio
                    Me.DutyField = -1
            End Select
        End Set
    End Property
    <Browsable(False)>
    Public Property SizeFraction() As Double
        Get
            Return Me.sizeFractionField
        End Get
        Set(ByVal value As Double)
            Me.sizeFractionField = value
        End Set
    End Property
    <OurDisplayName("LBL_SizeFraction")>
    Public Property SizeFractionEx() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(Me.sizeFractionField, 213, 0, -1)
        End Get
        Set(ByVal value As String)
            Me.sizeFractionField = tpdxGlobals.Converter.GetValueByString(value, 213, -1, 0)
        End Set
    End Property

    <Browsable(False)>
    Public Property CoolGroup() As CoolGroup
        Get
            Return Me.CoolGroupField
        End Get
        Set(ByVal value As CoolGroup)
            Me.CoolGroupField = value

            ' Under UKBRStudio the parent system's BRUKL cooling circuit is kept in step with this
            ' group, and it is cleared when the group is Nothing. ParentObject must already be
            ' set, or this line throws.
            If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                CType(Me.ParentObject.RegsObject, BRUKL_System).BRUKL_CoolCirc = If(value Is Nothing, Nothing, CType(value.RegsObject, BRUKL_CoolCirc))
            End If
        End Set
    End Property
    <Browsable(False)>
    Public Property DesignCondition() As DesignCondition
        Get
            Return Me.designConditionField
        End Get
        Set(ByVal value As DesignCondition)
            Me.designConditionField = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid. It follows the same sized/fixed and client rules as Duty.
    ''' </summary>
    <Browsable(False)>
    Public Property HeatingDuty() As String
        Get
            Dim cDescr As String = ""

            If Me.HeatingDutyField = -1 Then
                cDescr = rm.GetString("LBL_Sized")
            Else
                cDescr = tpdxGlobals.Converter.GetStringByValue(HeatingDutyField, 51, 0, -1)
            End If

            Return cDescr

        End Get
        Set(ByVal value As String)

            Select Case tpdxGlobals.LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio


                    If value = rm.GetString("LBL_Sized") Then
                        Me.HeatingDutyField = -1
                    ElseIf value = rm.GetString("LBL_Value") Then
                        Me.HeatingDutyField = 5000
                    Else
                        Me.HeatingDutyField = tpdxGlobals.Converter.GetValueByString(value, 51, -1, 0)
                    End If

                Case tpdxEnums.LaunchClientType.UKBRStudio
                    Me.HeatingDutyField = -1
            End Select
        End Set
    End Property

    <Browsable(False)>
    Public Property HeatingDesignCondition() As DesignCondition
        Get
            Return Me.HeatingDesignConditionField
        End Get
        Set(ByVal value As DesignCondition)
            Me.HeatingDesignConditionField = value
        End Set
    End Property
    <Browsable(False)>
    Public Property HeatingSizeFraction() As Double
        Get
            Return Me.HeatingSizeFractionField
        End Get
        Set(ByVal value As Double)
            Me.HeatingSizeFractionField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property HeatingGroup() As HeatGroup
        Get
            Return Me.HeatingGroupField
        End Get
        Set(ByVal value As HeatGroup)
            Me.HeatingGroupField = value

            ' Mirrors the CoolGroup setter for the BRUKL heating circuit, with the same need for
            ' ParentObject.
            If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                CType(Me.ParentObject.RegsObject, BRUKL_System).BRUKL_HeatCirc = If(value Is Nothing, Nothing, CType(value.RegsObject, BRUKL_HeatCirc))
            End If

        End Set
    End Property

    ''' <summary>
    ''' Builds a copy for system sys and remaps design conditions and groups through dcs and grps. A
    ''' reference is left unset when its map is Nothing. A reference missing from its map makes the
    ''' dictionary lookup throw KeyNotFoundException.
    ''' </summary>
    Public Overrides Function Clone(ByVal sys As HVACBase, ByVal srcs As System.Collections.Generic.Dictionary(Of FuelSource, FuelSource), ByVal dcs As System.Collections.Generic.Dictionary(Of DesignCondition, DesignCondition), ByVal grps As System.Collections.Generic.Dictionary(Of BaseGroup, BaseGroup)) As compBase

        Dim c As New compChilledBeam

        c.GroupType = Me.GroupType

        c.GUID = Me.GUID
        c.Name = Me.Name
        ' ParentObject is set before the group properties because, under UKBRStudio, their setters
        ' write into sys's regs object.
        c.ParentObject = sys
        ' The type is copied through its label, so the setter maps it back to the code and runs
        ' Init.
        c.Type = Me.Type
        c.InductionRatio = Me.InductionRatio
        c.BypassFactor = Me.BypassFactor
        ' Copied as a string, so the client rules apply. Under UKBRStudio the copy becomes sized,
        ' and under a client other than Systems, NPOStudio or UKBRStudio it keeps the default -1.
        c.Duty = Me.Duty
        c.SizeFraction = Me.SizeFraction
        ' The raw field is copied, so unlike Duty the heating duty keeps its value whatever the
        ' client.
        c.HeatingDutyField = Me.HeatingDutyField
        c.HeatingSizeFraction = Me.HeatingSizeFraction
        ' And evaluates both null checks, and either being Nothing skips the mapping.
        If Not Me.DesignCondition Is Nothing And Not dcs Is Nothing Then
            c.DesignCondition = dcs(Me.DesignCondition)
        End If
        If Not Me.CoolGroup Is Nothing And Not grps Is Nothing Then
            c.CoolGroup = grps(Me.CoolGroup)
        End If
        If Not Me.HeatingDesignCondition Is Nothing And Not dcs Is Nothing Then
            c.HeatingDesignCondition = dcs(Me.HeatingDesignCondition)
        End If
        If Not Me.HeatingGroup Is Nothing And Not grps Is Nothing Then
            c.HeatingGroup = grps(Me.HeatingGroup)
        End If

        Return c
    End Function

    ''' <summary>
    ''' With bAdd a new chilled beam is added to the given TPD.SystemZone. Otherwise obj must
    ''' already be a TPD.ChilledBeam, which is updated in place.
    ''' </summary>
    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim cb As TPD.ChilledBeam = Nothing
        If bAdd = True Then
            cb = CType(obj, TPD.SystemZone).AddChilledBeam
        Else
            cb = CType(obj, TPD.ChilledBeam)
        End If

        If Not Me.CoolGroup Is Nothing Then
            cb.SetCoolingGroup(Me.CoolGroup.TPDObject)
        End If

        ' Comparing the label is the same as testing DutyField = -1. Example: DutyField 3000
        ' exports as a constant 3000, while -1 exports as sized with the size fraction and any
        ' design condition.
        If Me.Duty = rm.GetString("LBL_Sized") Then
            cb.CoolingDuty.Type = TPD.tpdSizedVariable.SV_SIZED
            If Not tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then cb.CoolingDuty.SizeFraction = Me.sizeFractionField
            If Not Me.DesignCondition Is Nothing Then
                cb.CoolingDuty.AddDesignCondition(Me.DesignCondition.TPDObject)
            End If
        Else
            cb.CoolingDuty.Type = TPD.tpdSizedVariable.SV_CONSTANT
            cb.CoolingDuty.Value = Me.DutyField
        End If

        cb.BypassFactor.Value = Me.BypassFactor

        ' Passive beams go to the minimum facade position, and both active types go to the
        ' maximum.
        Select Case Me.typeField
            Case 0  'passive Cooled 
                cb.ZonePosition = TPD.tpdZoneComponentPosition.ZCP_MIN_FACADE

            Case 1 'active
                cb.ZonePosition = TPD.tpdZoneComponentPosition.ZCP_MAX_FACADE

            Case 2  'active with heating
                cb.ZonePosition = TPD.tpdZoneComponentPosition.ZCP_MAX_FACADE

        End Select

        cb.DesignFlowType = TPD.tpdFlowRateType.FR_INDUCTION_RATIO

        ' Flags is 1 only for active-with-heating, and only then are the heating group and heating
        ' duty written. Other types set none of the heating side.
        If (Me.typeField = 2) Then
            cb.Flags = 1
            If Not Me.HeatingGroup Is Nothing Then
                cb.SetHeatingGroup(Me.HeatingGroup.TPDObject)
            End If
            If Me.HeatingDuty = rm.GetString("LBL_Sized") Then
                cb.HeatingDuty.Type = TPD.tpdSizedVariable.SV_SIZED
                If Not tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then cb.HeatingDuty.SizeFraction = Me.HeatingSizeFractionField
                If Not Me.HeatingDesignCondition Is Nothing Then
                    cb.HeatingDuty.AddDesignCondition(Me.HeatingDesignCondition.TPDObject)
                End If
            Else
                cb.HeatingDuty.Type = TPD.tpdSizedVariable.SV_CONSTANT
                cb.HeatingDuty.Value = Me.HeatingDutyField
            End If

        Else
            cb.Flags = 0
        End If

        ' The component takes the GUID of the exported TPD object, replacing any value copied by
        ' Clone.
        Me.GUID = cb.GUID


        Return cb
    End Function

    ''' <summary>
    ''' These Set methods assign fields directly and skip the BRUKL updates in the CoolGroup and
    ''' HeatingGroup setters. Serialise passes them to SerialiseIndex for assigning references.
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
    ''' Key names fix the stored layout. References go through SerialiseIndex against the
    ''' plantroom's CoolGroups, HeatGroups and DesignConditions lists, so TheProject.Plantroom must
    ''' exist before this runs.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("type", typeField)
        node.Serialise("inductionRatio", inductionRatioField)
        node.Serialise("BypassFactor", BypassFactorField)
        node.Serialise("Duty", DutyField)
        node.Serialise("sizeFraction", sizeFractionField)
        node.SerialiseIndex(Of CoolGroup)("CoolGroup", TheProject.Plantroom.CoolGroups, CoolGroupField, AddressOf SetCoolGroup)
        node.SerialiseIndex(Of DesignCondition)("designCondition", TheProject.Plantroom.DesignConditions, designConditionField, AddressOf SetDesignCondition)

        node.Serialise("HeatingDuty", HeatingDutyField)

        node.Serialise("HeatingSizeFraction", HeatingSizeFractionField)

        node.SerialiseIndex(Of HeatGroup)("HeatingGroup", TheProject.Plantroom.HeatGroups, HeatingGroupField, AddressOf SetHeatingGroup)

        node.SerialiseIndex(Of DesignCondition)("HeatingDesignCondition", TheProject.Plantroom.DesignConditions, HeatingDesignConditionField, AddressOf SetHeatingDesignCondition)

    End Sub


End Class
