' Models a heat pump circuit that holds only an air-source heat pump and the refrigerant group it
' serves, with no water loop. It keeps a two-way link with the group. The constructor,
' InitComponents, the RefrigerantGroup getter and Serialise point the group's Circuit at this
' instance, and Clear undoes the link and unregisters the group. CircuitLength drives the group's
' design pressure drop. Export writes the heat pump to a TPD plant room and pipes it to the group.
Imports System.ComponentModel
Imports System.Drawing
Imports TasConv
Public Class hcHeatPump
    Inherits BaseCircuit

    Dim rm As System.Resources.ResourceManager
    Public Sub New()
        MyBase.New()
        rm = My.Resources.Resources.ResourceManager
        Init()
    End Sub

    Public Sub New(refgrp As RefGroup)
        MyBase.New()
        rm = My.Resources.Resources.ResourceManager

        ' Assigned before Init so that InitComponents links the group back to this circuit. It is
        ' registered in the plantroom list afterwards, only if not already present.
        RefrigerantGroup = refgrp

        Init()
        If Not TheProject.Plantroom.RefrigerantGroups.Contains(refgrp) Then
            TheProject.Plantroom.RefrigerantGroups.Add(refgrp)
        End If
    End Sub
    Private Sub Init()

        Name = rm.GetString("LBL_NewRefrigerantCircuit")
        HeatPump.GroupType = tpdxEnums.GroupType.Refrigerant
        InitComponents()
    End Sub
    Public Overrides Sub InitComponents()
        ' The heat pump is the only component; the refrigerant group stays outside the list and is
        ' linked through its Circuit.
        Components.Clear()
        Components.Add(HeatPumpField)

        If RefrigerantGroup IsNot Nothing Then
            RefrigerantGroup.Circuit = Me
        End If
    End Sub

    Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            Return (tpdxEnums.CircuitType.HC_HP)
        End Get
    End Property

    Public Overrides Sub Clear()
        ' Breaks the back-link and drops the group from the plantroom list before clearing the
        ' field.
        If Me.GroupField IsNot Nothing Then
            GroupField.Circuit = Nothing
            If TheProject.Plantroom.RefrigerantGroups.Contains(GroupField) Then
                TheProject.Plantroom.RefrigerantGroups.Remove(GroupField)
            End If
        End If
        GroupField = Nothing
    End Sub

    Private HeatPumpField As New compAirSourceHeatPump
    Private GroupField As RefGroup = Nothing
    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            Return 0 + tpdxEnums.GroupType.Heating + tpdxEnums.GroupType.Refrigerant
        End Get
    End Property

    <Browsable(False)>
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            MyBase.CircuitLength = value
            ' The pressure drop is 17 plus a quarter of the length. For example, a length of 100
            ' gives 17 + 25 = 42. The setter needs a group to be attached.
            RefrigerantGroup.DesignPressureDrop = 17 + CircuitLength / 4
        End Set
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv() As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            ' Parsed through Converter with index 12, matching the getter, so the text round-trips
            ' to the same length.
            Dim val As Double = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = val
        End Set
    End Property

    <OurDisplayName("LBL_AirSourceHeatPumpNoDash"), OurCategory("LBL_Components")>
    Public Property HeatPump() As compAirSourceHeatPump
        Get
            Return HeatPumpField
        End Get
        Set(Value As compAirSourceHeatPump)
            HeatPumpField = Value
        End Set
    End Property

    <OurDisplayName("LBL_RefrigerantGroup"), OurCategory("LBL_Components")>
    Public Property RefrigerantGroup() As RefGroup
        Get
            ' Re-links the group to this circuit whenever it is read, if the link had been
            ' changed.
            If GroupField IsNot Nothing AndAlso GroupField.Circuit IsNot Me Then
                GroupField.Circuit = Me
            End If
            Return GroupField
        End Get
        Set(ByVal Value As RefGroup)
            GroupField = Value
        End Set
    End Property

    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        RefrigerantGroup.Name = String.Format(rm.GetString("FMT_NameRefrigerantCollection"), Name)
        ' The names are derived from the circuit name just before export.
        HeatPump.Name = String.Format(rm.GetString("FMT_NameHeatPump"), Name)


        Dim refgrp As TPD.RefrigerantGroup = RefrigerantGroup.TPDObject
        ' Only the heat pump is exported; the group's existing TPDObject is the other end of the
        ' pipes.
        Dim hp As TPD.AirSourceHeatPump = Me.HeatPump.Export(plnt, True)
        ' The heat pump sits at offset, and the group sits 210 units to its right, the same group
        ' position the water-loop circuits use.
        hp.SetPosition(offset.X, offset.Y)
        refgrp.SetPosition(offset.X + 210, offset.Y)

        ' Heat pump port 1 is piped to the group and back, forming a flow and return pair.
        plnt.AddPipe(hp, 1, refgrp, 1)
        plnt.AddPipe(refgrp, 1, hp, 1)

    End Sub

    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' grps must contain this circuit's group, or the Dictionary lookup throws. The cloned heat
        ' pump replaces the one the constructor created.
        Dim ct As New hcHeatPump With {
            .Name = Name,
            .RefrigerantGroup = grps(RefrigerantGroup),
            .HeatPump = HeatPump.Clone(Nothing, srcs, Nothing, Nothing)}

        ' Rebuilds Components so it holds the cloned heat pump instead of the constructor's, and
        ' links the cloned group back.
        ct.InitComponents()
        ' Set after the group is in place, because the setter writes the group's pressure drop.
        ct.CircuitLength = CircuitLength
        Return ct
    End Function
    Public Sub SetGroup(y As RefGroup)

        ' Plain field assignment used as the serialiser's setter; the Circuit link is restored in
        ' Serialise.
        GroupField = y

    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compAirSourceHeatPump)("HeatPump", HeatPumpField)
        node.SerialiseIndex(Of RefGroup)("Group", TheProject.Plantroom.RefrigerantGroups, GroupField, AddressOf SetGroup)
        ' After SerialiseIndex has resolved the group on read, points the group's Circuit back at
        ' this circuit.
        If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then
            GroupField.Circuit = Me
        End If
    End Sub
End Class
