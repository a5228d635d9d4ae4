Option Explicit On

Imports System.ComponentModel
Imports System.Collections.ObjectModel
''' <summary>
''' Domestic hot water circuit with a primary tank, a secondary tank, a group pump and a DHW group.
''' </summary>
Public Class dcirc2Tank
    Inherits BaseSecondaryCirculationCircuit

    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <param name="parent">parent BaseCircuit object</param>
    ''' <remarks></remarks>
    Public Sub New(parent As BaseCircuit)
        MyBase.New(parent)
        PrimaryTank = Nothing
        SecondaryTank = Nothing
        If LCUKBR() Then
            Name = RM.GetString("LBL_NewHWSCircuit")
        Else
            Name = RM.GetString("LBL_NewDHWCircuit")
        End If
        PrimaryTank = New compTank(Me)
        SecondaryTank = New compTank(Me)
        PrimaryTank.Name = RM.GetString("LBL_PrimaryTank")
        SecondaryTank.Name = RM.GetString("LBL_SecondaryTank")
        ' This replaces the pump created by the base constructor with a new one owned by this
        ' instance.
        GroupPump = New compPump(Me)
    End Sub

    ''' <summary>
    ''' returns the type of the Circuit - implements required function in BaseCircuit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.D_2Tank
        End Get
    End Property

    ''' <summary>
    ''' returns a collection of the components in the Circuit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Components As Collection(Of compBase)
        Get
            ' A nested circuit reports its parent's components rather than its own.
            If Parent IsNot Nothing Then Return Parent.Components
            Return MyBase.Components
        End Get
    End Property

    ''' <summary>
    ''' clears the object - implements required function in BaseCircuit 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Clear()
        If Parent IsNot Nothing Then
            ' A nested circuit clears through its parent and changes nothing of its own.
            Parent.Clear() : Exit Sub
        End If
        ' remove the group too
        If DHWGroup IsNot Nothing Then
            ' The group's link to this circuit is cleared before the group is removed from the
            ' plant room.
            DHWGroup.Circuit = Nothing
            PlantRoom.RemoveDHWGroup(DHWGroup)
        End If
        DHWGroup = Nothing
    End Sub

    ''' <summary>
    ''' the group combination types allowed for the circuit - implements required function in BaseCircuit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            Return 0 + 4
        End Get
    End Property


    ''' <summary>
    ''' the lengths of primary, return to secondary and secondary circulation sections of pipe
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)>
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal value As Double)
            ' The base value must be set first, because the lines below read CircuitLength back.
            ' Both tanks and DHWGroup must already be set. For example, a length of 40 gives a
            ' group drop of 17 + 40/4 = 27, so the pump peak is (25 + 25 + 27) / 0.712 ≈ 108.1.
            MyBase.CircuitLength = value
            PrimaryTank.DesignPressureDropTank = 25.0
            SecondaryTank.DesignPressureDropTank = 25.0
            DHWGroup.DesignPressureDrop = 17.0 + (CircuitLength / 4)
            GroupPump.PeakPressure = (PrimaryTank.DesignPressureDropTank + SecondaryTank.DesignPressureDropTank + DHWGroup.DesignPressureDrop) / 0.712
        End Set
    End Property

    '''<exclude/>
    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv() As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12)
        End Get
        Set(ByVal value As String)
            Dim dTemp As Double = Converter.GetValueByString(value, 12)
            CircuitLength = dTemp
        End Set
    End Property

    Private _PrimaryTank As compTank
    ''' <summary>
    ''' the primary storage vessel
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PrimaryTank")>
    Public Property PrimaryTank() As compTank
        Get
            Return _PrimaryTank
        End Get
        Set(ByVal value As compTank)
            _PrimaryTank = value
        End Set
    End Property

    Private _SecondaryTank As compTank
    ''' <summary>
    ''' the secondary storage vessel
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SecondaryTank")>
    Public Property SecondaryTank() As compTank
        Get
            Return _SecondaryTank
        End Get
        Set(ByVal value As compTank)
            _SecondaryTank = value
        End Set
    End Property

    ''' <summary>
    ''' Exports this Circuit to the TPD Add-on - implements required function in BaseCircuit
    ''' </summary>
    ''' <param name="plnt">the Plantroom object to contain the Circuit</param>
    ''' <remarks></remarks>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        Dim t1 As TPD.Tank = CType(PrimaryTank.Export(plnt, True), TPD.Tank)
        Dim t2 As TPD.Tank = CType(SecondaryTank.Export(plnt, True), TPD.Tank)
        Dim tGrp = CType(DHWGroup.TPDObject, TPD.DHWGroup)
        Dim p1 As TPD.Pump = CType(GroupPump.Export(plnt, True), TPD.Pump)
        ' Layout offsets are measured from the supplied offset. The tanks are stacked 200 apart,
        ' followed by the pump and then the group.
        t1.SetPosition(offset.X + 200, offset.Y)
        t2.SetPosition(offset.X + 200, offset.Y + 200)
        p1.SetPosition(offset.X + 300, offset.Y)
        tGrp.SetPosition(offset.X + 400, offset.Y)

        ' The flow path runs secondary tank, primary tank, pump, group.
        plnt.AddPipe(t2, 1, t1, 1)
        plnt.AddPipe(t1, 1, p1, 1)
        plnt.AddPipe(p1, 1, tGrp, 1)
        If LCUKBR() Then
            ' Here the return pipe runs straight from the group back to the secondary tank.
            plnt.AddPipe(tGrp, 1, t2, 1)
        Else
            ' Otherwise the return runs through two positioned junctions, one connected to the
            ' secondary tank and one to the group.
            Dim Jn1 = plnt.AddJunction()
            Dim Jn2 = plnt.AddJunction()
            Jn1.SetPosition(offset.X + 220, offset.Y + 220)
            Jn2.SetPosition(offset.X + 360, offset.Y + 70)
            Jn1.SetDirection(TPD.tpdDirection.tpdD180) : Jn2.SetDirection(TPD.tpdDirection.tpdD0)
            plnt.AddPipe(Jn1, 1, t2, 1)
            plnt.AddPipe(tGrp, 1, Jn2, 1)
        End If
    End Sub

    ''' <summary>
    ''' creates an equivalent object in the project hub - implements required function in BaseCircuit
    ''' </summary>
    ''' <param name="parent">the new parent</param>
    ''' <param name="srcs">dictionary of the equivalences between the original and cloned Fuel Sources</param>
    ''' <param name="renews">dictionary of the equivalences between the original and cloned Renewables</param>
    ''' <param name="grps">dictionary of the equivalences between the original and cloned Groups</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone(parent As BaseCircuit, srcs As Dictionary(Of IFuelSource, IFuelSource),
                                    renews As Dictionary(Of Renewable, Renewable),
                                    grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim newC As New dcirc2Tank(parent)
        newC.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        newC.Name = Name
        ' grps must contain this circuit's group, or the dictionary lookup throws.
        newC.DHWGroup = CType(grps(DHWGroup), DHWGroup)
        newC.PrimaryTank = PrimaryTank.Clone(newC, srcs, Nothing)
        newC.SecondaryTank = SecondaryTank.Clone(newC, srcs, Nothing)
        newC.GroupPump = GroupPump.Clone(newC, srcs, Nothing)
        newC.SecondaryCirculationTimerSwitch = SecondaryCirculationTimerSwitch
        newC.BRUKLGroupPumpPeakPower = BRUKLGroupPumpPeakPower
        ' This must come after the group, tanks and pump are assigned, because the setter uses all
        ' of them.
        newC.CircuitLength = CircuitLength 'initialises pressure drops etc.
        Dim r1 = CType(DHWGroup.RegsObject, BRUKL_DHWCirc)
        ' The clone's group receives a new regulations object that copies only the DHW type, not
        ' the source's other regulations data.
        Dim r2 As New BRUKL_DHWCirc
        r2.DHWType = New BRUKLDHWType(r1.DHWType.Type)
        newC.DHWGroup.RegsObject = r2
        Return newC
    End Function

    Public Sub SetDHWGroup(y As DHWGroup)
        DHWGroup = y
    End Sub

    ''' <summary>
    ''' persistence function inherited from BaseSecondaryCirculationCircuit
    ''' </summary>
    ''' <param name="node">xml node to serialise to/from</param>
    ''' <remarks></remarks>
    Overrides Sub Serialise(node As XmlWrapper)
        ' The base state, including the group, is handled before the tanks.
        MyBase.Serialise(node)
        node.Serialise("PrimaryTank", PrimaryTank, Me)
        node.Serialise("SecondaryTank", SecondaryTank, Me)
    End Sub

End Class
