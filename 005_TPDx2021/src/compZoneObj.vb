' Models a zone-level system component that holds a duty (sized or fixed), a size fraction, a
' design condition and one linked group, which may be a heat, electrical or fuel group. Duty and
' SizeFractionEx convert user text through Converter into raw fields, and DutyValue gives the duty
' as a plain number. Serialise handles both saving and loading. It writes the group under a key
' for its type and, on reading, tries each key in turn until one yields a group.
Imports System.ComponentModel

Public Class compZoneObj
    Inherits sysCompBase

    ''' <summary>
    ''' -1 marks a sized duty, which DutyValue reports as 0.
    ''' </summary>
    Private DutyField As Double = -1
    Private GroupField As BaseGroup = Nothing
    Private SizeFractionField As Double = 1.0
    Private designConditionField As DesignCondition = Nothing


    Public Sub New(ByVal sys As HVACBase)
        MyBase.New(sys)

        Init()
    End Sub

    Protected Overrides Sub Init()

    End Sub

#Region "Properties"

#Region "Sizing"

    <OurDisplayName("LBL_Duty")>
    <Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Duty() As String
        Get
            Dim str As String = ""

            If DutyField = -1 Then
                str = RM.GetString("LBL_Sized")
            Else
                str = Converter.GetStringByValue(DutyField, 51, 0, -1)
            End If

            Return str
        End Get

        Set(ByVal Value As String)
            ' Systems and NPOStudio accept the Sized label, the Value label (stored as 5000.0) or
            ' a number, UKBRStudio always forces sized, and any other client leaves the duty
            ' unchanged.
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio
                    If Value = RM.GetString("LBL_Sized") Then
                        DutyField = -1
                    ElseIf Value = RM.GetString("LBL_Value") Then
                        DutyField = 5000.0
                    Else
                        DutyField = Converter.GetValueByString(Value, 51, -1, 0)
                    End If
                Case tpdxEnums.LaunchClientType.UKBRStudio
                    DutyField = -1
            End Select
        End Set
    End Property
    <Browsable(False)>
    Public ReadOnly Property DutyValue() As Double
        Get
            ' A sized duty has no number yet, so 0.0 is returned instead of the -1 marker, while a
            ' fixed 5000 comes back as 5000.
            If DutyField = -1 Then
                Return 0.0
            Else
                Return DutyField
            End If
        End Get
    End Property

    <Browsable(False)>
    Public Overridable Property Group() As BaseGroup
        Get
            Return GroupField
        End Get
        Set(ByVal Value As BaseGroup)
            GroupField = Value
        End Set
    End Property
    <Browsable(False)>
    Public Property DesignCondition() As DesignCondition
        Get
            Return designConditionField
        End Get
        Set(ByVal value As DesignCondition)
            designConditionField = value
        End Set
    End Property
    <Browsable(False)>
    Public Property SizeFraction() As Double
        Get
            Return SizeFractionField
        End Get
        Set(value As Double)
            SizeFractionField = value
        End Set
    End Property
    <OurDisplayName("LBL_SizeFraction")>
    Public Property SizeFractionEx() As String
        Get
            ' Text form of SizeFraction through converter code 213 in both directions; the default
            ' fraction is 1.0.
            Return Converter.GetStringByValue(SizeFractionField, 213, 0, -1)
        End Get
        Set(ByVal Value As String)
            SizeFractionField = Converter.GetValueByString(Value, 213, -1, 0)
        End Set
    End Property


#End Region

#End Region

#Region "Link"

    ''' <summary>
    ''' These are callbacks for SerialiseIndex, so that a link read by its index can be assigned.
    ''' </summary>
    Public Sub SetDesignCondition(ByVal y As DesignCondition)
        designConditionField = y
    End Sub
    Public Sub SetGroup(ByVal y As BaseGroup)
        GroupField = y
    End Sub

#End Region

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)


        ' This one method both writes and reads, chosen by node.Type, so each key must stay the
        ' same on both paths.
        node.Serialise("Duty", DutyField)

        If node.Type = XmlWrapper.WRType.Write Then
            'write only
            If TypeOf GroupField Is HeatGroup Then
                node.SerialiseIndex("HeatGroup", ParentObject.Project.Plantroom.HeatGroups, CType(GroupField, HeatGroup), AddressOf SetGroup)
            ElseIf TypeOf GroupField Is ElecGroup Then
                node.SerialiseIndex("ElecGroup", ParentObject.Project.Plantroom.ElectricGroups, CType(GroupField, ElecGroup), AddressOf SetGroup)
            ElseIf TypeOf GroupField Is FuelGroup Then
                node.SerialiseIndex("FuelGroup", ParentObject.Project.Plantroom.FuelGroups, CType(GroupField, FuelGroup), AddressOf SetGroup)
            End If
        Else
            'read everything
            ' Each index is read into a variable of its group's type: a converted GroupField passed
            ' ByRef is only a copy, so a group found at once (its list already loaded) was lost.
            Dim hg As HeatGroup = Nothing, eg As ElecGroup = Nothing, fg As FuelGroup = Nothing
            node.SerialiseIndex("HeatGroup", ParentObject.Project.Plantroom.HeatGroups, hg, AddressOf SetGroup)
            If hg IsNot Nothing Then GroupField = hg
            ' Later keys are only tried while GroupField is still Nothing, so the first match in
            ' the order heat, electrical, fuel wins; a group set before reading also skips them.
            If GroupField Is Nothing Then

                node.SerialiseIndex("ElecGroup", ParentObject.Project.Plantroom.ElectricGroups, eg, AddressOf SetGroup)
                If eg IsNot Nothing Then GroupField = eg
            End If
            If GroupField Is Nothing Then

                node.SerialiseIndex("FuelGroup", ParentObject.Project.Plantroom.FuelGroups, fg, AddressOf SetGroup)
                If fg IsNot Nothing Then GroupField = fg
            End If
        End If

        node.Serialise("SizeFraction", SizeFractionField)
        ' The design condition is looked up in the plant room's list under the lower-case key
        ' "designCondition"; ParentObject.Project.Plantroom must be reachable here, as it must for
        ' the groups.
        node.SerialiseIndex("designCondition", ParentObject.Project.Plantroom.DesignConditions, designConditionField, AddressOf SetDesignCondition)
    End Sub

End Class
