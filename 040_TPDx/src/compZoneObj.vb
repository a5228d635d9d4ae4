' Describes a zone-level component that carries a duty, a size fraction, a design condition and
' one plant group, which may be a heat group or an electrical group. Duty is stored as a number
' where -1 means sized. Duty presents it as grid text under launch-client rules, and DutyValue as
' a number with sized read as 0. Serialise writes the group under a key chosen by its type, and on
' read restores it through SetGroup, trying the heat group key before the electrical one.
Imports System.ComponentModel

Public Class compZoneObj
    Inherits compBase


    ''' <summary>
    ''' A value of -1 marks a sized duty; DutyValue reads it as 0 and Duty as the sized label.
    ''' </summary>
    Private DutyField As Double = -1
    Private GroupField As BaseGroup = Nothing
    Private SizeFractionField As Double = 1
    Private designConditionField As DesignCondition = Nothing

    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        Init()
    End Sub
    Public Sub New(sys As HVACBase)
        ParentObject = sys
        Init()
    End Sub

    Protected Overrides Sub Init()
    End Sub

    <OurDisplayName("LBL_Duty")>
    <Editor(GetType(SizedCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property Duty As String
        Get
            Dim s As String = ""
            If DutyField = -1 Then
                s = rm.GetString("LBL_Sized")
            Else
                s = Converter.GetStringByValue(DutyField, 51)
            End If
            Return s
        End Get
        Set(value As String)
            ' Systems and NPOStudio parse the text or pick sized or 5000, UKBRStudio forces sized
            ' whatever the input, and any other client ignores the edit.
            Select Case LaunchClient
                Case LaunchClientType.Systems, LaunchClientType.NPOStudio
                    If value = rm.GetString("LBL_Sized") Then 'MAGIC_STRING
                        DutyField = -1
                    ElseIf value = rm.GetString("LBL_Value") Then 'MAGIC_STRING
                        DutyField = 5000
                    Else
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
    Public ReadOnly Property DutyValue As Double
        Get
            ' Example: a sized duty (-1) gives 0, and a fixed duty of 5000 gives 5000.
            If DutyField = -1 Then
                Return 0
            Else
                Return DutyField
            End If
        End Get
    End Property

    <Browsable(False)>
    Public Overridable Property Group As BaseGroup
        Get
            Return GroupField
        End Get
        Set(value As BaseGroup)
            GroupField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property DesignCondition As DesignCondition
        Get
            Return designConditionField
        End Get
        Set(value As DesignCondition)
            designConditionField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property SizeFraction As Double
        Get
            Return SizeFractionField
        End Get
        Set(value As Double)
            SizeFractionField = value
        End Set
    End Property

    ''' <summary>
    ''' Text view of SizeFraction for the grid, formatted and parsed by Converter with code 213; the
    ''' fraction starts at 1.
    ''' </summary>
    <OurDisplayName("LBL_SizeFraction")>
    Public Property SizeFractionEx As String
        Get
            Return Converter.GetStringByValue(SizeFractionField, 213)
        End Get
        Set(value As String)
            SizeFractionField = Converter.GetValueByString(value, 213)
        End Set
    End Property

    Public Sub SetDesignCondition(ByVal y As DesignCondition)
        designConditionField = y
    End Sub
    Public Sub SetGroup(ByVal y As BaseGroup)
        GroupField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Duty", DutyField)
        ' On write, the group's runtime type picks the key; no group entry is written when the
        ' group is unset or is neither a HeatGroup nor an ElecGroup.
        If node.Type = XmlWrapper.WRType.Write Then
            If TypeOf GroupField Is HeatGroup Then
                node.SerialiseIndex("HeatGroup", TheProject.Plantroom.HeatGroups, DirectCast(GroupField, HeatGroup), AddressOf SetGroup)
            ElseIf TypeOf GroupField Is ElecGroup Then
                node.SerialiseIndex("ElecGroup", TheProject.Plantroom.ElectricGroups, DirectCast(GroupField, ElecGroup), AddressOf SetGroup)
            End If
        Else
            ' On read, the heat group key is tried first, and the electrical group key only if no
            ' heat group was set through SetGroup.
            node.SerialiseIndex("HeatGroup", TheProject.Plantroom.HeatGroups, DirectCast(GroupField, HeatGroup), AddressOf SetGroup)
            If GroupField Is Nothing Then
                node.SerialiseIndex("ElecGroup", TheProject.Plantroom.ElectricGroups, DirectCast(GroupField, ElecGroup), AddressOf SetGroup)
            End If
        End If
        node.Serialise("SizeFraction", SizeFractionField)
        ' The design condition follows the size fraction and is stored by SerialiseIndex against
        ' the plant room's design condition list.
        node.SerialiseIndex("designCondition", TheProject.Plantroom.DesignConditions, designConditionField, AddressOf SetDesignCondition)
    End Sub
End Class
