Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' Abstract base for circuits with a DHW group, a group pump, a timer switch flag and a stored peak
''' pump power. Derived circuits add their own components.
''' </summary>
Public MustInherit Class BaseSecondaryCirculationCircuit
    Inherits BaseCircuit

    Private _DHWGroup As DHWGroup

    ''' <summary>
    ''' the associated DHWGroup
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DHWGroup")>
    Public Property DHWGroup As DHWGroup
        Get
            Return _DHWGroup
        End Get
        Set(value As DHWGroup)
            _DHWGroup = value
        End Set
    End Property

    Private _GroupPump As compPump
    ''' <summary>
    ''' the group pump
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DHWGroupPump")>
    Public Property GroupPump() As compPump
        Get
            Return _GroupPump
        End Get
        Set(value As compPump)
            _GroupPump = value
        End Set
    End Property

    Private _SecondaryCirculationTimerSwitch As Boolean
    ''' <summary>
    ''' has a timer switch
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)>
    Public Property SecondaryCirculationTimerSwitch As Boolean
        Get
            Return _SecondaryCirculationTimerSwitch
        End Get
        Set(value As Boolean)
            _SecondaryCirculationTimerSwitch = value
        End Set
    End Property


    Private _BRUKLGroupPumpPeakPower As Double
    ''' <summary>
    ''' peak pump power
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)>
    Public Property BRUKLGroupPumpPeakPower() As Double
        Get
            Return _BRUKLGroupPumpPeakPower
        End Get
        Set(ByVal value As Double)
            _BRUKLGroupPumpPeakPower = value
        End Set
    End Property

    <OurCategory("LBL_SecondaryCirculation")>
    <OurDisplayName("LBL_TimerSwitch")>
    <Editor(GetType(YesNoCombo), GetType(UITypeEditor))>
    Public Property SecondaryCirculationTimerSwitchDisplay As String
        Get
            Return If(SecondaryCirculationTimerSwitch, RM.GetString("LBL_Yes"), RM.GetString("LBL_No"))
        End Get
        Set(value As String)
            ' Only the localised "Yes" text sets the flag. Any other string, including an empty
            ' one, sets it to False.
            SecondaryCirculationTimerSwitch = (value = RM.GetString("LBL_Yes"))
        End Set
    End Property

    ''' <summary>
    ''' the group pump peak power
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_SecondaryCirculation")>
    <OurDisplayName("LBL_SecondaryCirculationPumpPower")>
    Public Property BRUKLGroupPumpPeakPowerConv() As String
        Get
            ' The stored value is multiplied by 1000 before formatting with converter code 51, and
            ' divided by 1000 on input. For example, a stored 0.25 is passed to the converter as
            ' 250.
            Return Converter.GetStringByValue(BRUKLGroupPumpPeakPower * 1000, 51)
        End Get
        Set(ByVal value As String)
            Dim dTemp As Double = Converter.GetValueByString(value, 51)
            BRUKLGroupPumpPeakPower = dTemp / 1000
        End Set
    End Property

    Public Sub SetGroup(y As DHWGroup)
        DHWGroup = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' The group is read as an index into PlantRoom.DHWGroups under the "Group" key.
        node.SerialiseIndex(Of DHWGroup)("Group", PlantRoom.DHWGroups, DHWGroup, AddressOf SetGroup)
        ' The "DHWGroup" key is tried only when the "Group" key left no group set.
        If DHWGroup Is Nothing Then
            node.SerialiseIndex(Of DHWGroup)("DHWGroup", PlantRoom.DHWGroups, DHWGroup, AddressOf SetGroup)
        End If
        node.Serialise("GroupPump", GroupPump, Me)
        node.Serialise("SecondaryCirculationTimerSwitch", SecondaryCirculationTimerSwitch)
        node.Serialise("BRUKLGroupPumpPeakPower", BRUKLGroupPumpPeakPower)
        ' On read, a group is linked back to this circuit so that each
        ' refers to the other; a circuit saved without a group stays without one.
        If node.Type = XmlWrapper.WRType.Read AndAlso DHWGroup IsNot Nothing Then
            DHWGroup.Circuit = Me
        End If
    End Sub

    ''' <summary>
    ''' default constructor
    ''' </summary>
    ''' <param name="pl">the parent Plantroom object</param>
    ''' <remarks></remarks>
    Public Sub New(pl As Plantroom)
        MyBase.New(pl)
        ' Every constructor starts with no group, a new pump owned by this circuit, the timer
        ' switch on and zero peak power.
        DHWGroup = Nothing
        GroupPump = New compPump(Me)
        SecondaryCirculationTimerSwitch = True
        BRUKLGroupPumpPeakPower = 0.0
    End Sub

    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <param name="pl">the parent Plantroom object</param>
    ''' <param name="dhwgrp">the associated DHWGroup</param>
    ''' <remarks></remarks>
    Sub New(pl As Plantroom, dhwgrp As DHWGroup)
        MyBase.New(pl)
        DHWGroup = Nothing
        GroupPump = New compPump(Me)
        SecondaryCirculationTimerSwitch = True
        BRUKLGroupPumpPeakPower = 0.0
        ' The group is assigned after the defaults. It is added to the plant room's list only if
        ' it is not already there, so it is never added twice.
        DHWGroup = dhwgrp
        If Not PlantRoom.DHWGroups.Contains(dhwgrp) Then PlantRoom.DHWGroups.Add(dhwgrp)
    End Sub

    ''' <summary>
    ''' constructor for use by derived class
    ''' </summary>
    ''' <param name="parent">the parent Basecircuit object</param>
    ''' <remarks></remarks>
    Public Sub New(parent As BaseCircuit)
        MyBase.New(parent)
        DHWGroup = Nothing
        GroupPump = New compPump(Me)
        SecondaryCirculationTimerSwitch = True
        BRUKLGroupPumpPeakPower = 0.0
    End Sub

End Class
