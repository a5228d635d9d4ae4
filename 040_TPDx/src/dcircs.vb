' Defines two plant circuits built on BaseCircuit: one with a primary tank, a secondary tank, a
' pump and a DHW group, and one with a pump that links an SHW panel to a port on another
' component. Setting either circuit's length recomputes pressure drops on its parts and derives
' the pump's peak pressure from their sum. Export places the parts into a TPD plant room at fixed
' offsets from a given point and joins them with pipes. Serialise reads or writes the parts,
' resolves the group or panel against the project plant room's lists, and on writing points that
' object's Circuit back at this circuit. When a circuit has a Parent, Components and Clear defer
' to that parent.
Imports System.ComponentModel

Public Class dcirc2Tank
    Inherits BaseCircuit

    Public Sub New()
        ' The tanks and pump are created here, but DHWGroup stays Nothing until assigned; the
        ' CircuitLength setter and Export both dereference it, so it must be set before either is
        ' used.
        Name = rm.GetString("LBL_NewDHWCircuit")
        PrimaryTankField = New compTank
        SecondaryTankField = New compTank
        PrimaryTankField.Name = rm.GetString("LBL_PrimaryTank")
        SecondaryTankField.Name = rm.GetString("LBL_SecondaryTank")
        PumpField = New compPump
    End Sub

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.D_2Tank
        End Get
    End Property

    Public Overrides ReadOnly Property Components As ObjectModel.Collection(Of compBase)
        Get
            ' A circuit with a Parent reports the parent's component list instead of its own.
            If Parent IsNot Nothing Then Return Parent.Components

            Return MyBase.Components
        End Get
    End Property

    ''' <summary>
    ''' Field initialisers run before the constructor body, so rm is already available when New
    ''' reads the labels.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Overrides Sub Clear()
        ' With a Parent, only the parent is cleared and this circuit's own group is left as it is.
        If Parent IsNot Nothing Then
            Parent.Clear()
            Exit Sub
        End If

        If DHWGroup IsNot Nothing Then
            ' The group's back-link is cut before the group leaves the plant room list; the
            ' Contains check makes a repeat Clear harmless.
            DHWGroup.Circuit = Nothing
            If TheProject.Plantroom.DHWGroups.Contains(DHWGroup) Then TheProject.Plantroom.DHWGroups.Remove(DHWGroup)

        End If

        DHWGroup = Nothing
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return 4
        End Get
    End Property

    <Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            ' Both tanks are reset to 25 on every change, and the pump is computed last because it
            ' sums the three drops set before it. For a length of 100 the group gets 17 + 100/4 =
            ' 42, and the pump gets (25 + 25 + 42) / 0.712 ≈ 129.2.
            MyBase.CircuitLength = value
            PrimaryTank.DesignPressureDropTank = 25
            SecondaryTank.DesignPressureDropTank = 25
            DHWGroup.DesignPressureDrop = 17 + CircuitLength / 4
            Pump.PeakPressure = (PrimaryTank.DesignPressureDropTank + SecondaryTank.DesignPressureDropTank + DHWGroup.DesignPressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Circuit")> <OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv As String
        Get
            ' This text form is what the property grid shows; the setter parses through Converter
            ' and assigns CircuitLength, so editing it also runs the pressure recompute.
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim OutVal As Double
            OutVal = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = OutVal
        End Set
    End Property

    Private PrimaryTankField As compTank = Nothing
    <OurCategory("LBL_Components")> <OurDisplayName("LBL_PrimaryTank")>
    Public Property PrimaryTank As compTank
        Get
            Return PrimaryTankField
        End Get
        Set(value As compTank)
            PrimaryTankField = value
        End Set
    End Property

    Private SecondaryTankField As compTank = Nothing
    <OurCategory("LBL_Components")> <OurDisplayName("LBL_SecondaryTank")>
    Public Property SecondaryTank As compTank
        Get
            Return SecondaryTankField
        End Get
        Set(value As compTank)
            SecondaryTankField = value
        End Set
    End Property

    Private PumpField As compPump = Nothing
    <OurCategory("LBL_Components")>
    Public Property Pump As compPump
        Get
            Return PumpField
        End Get
        Set(value As compPump)
            PumpField = value
        End Set
    End Property

    Private DHWGroupField As DHWGroup = Nothing
    <OurCategory("LBL_Components")> <OurDisplayName("LBL_DHWGroup")>
    Public Property DHWGroup As DHWGroup
        Get
            Return DHWGroupField
        End Get
        Set(value As DHWGroup)
            DHWGroupField = value
        End Set
    End Property

    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        ' The DHW group is not exported here; its TPDObject must already exist, while the tanks
        ' and pump are exported now.
        Dim Jn As TPD.PlantJunction = plnt.AddJunction
        Dim Jn2 As TPD.PlantJunction = plnt.AddJunction
        Dim tk As TPD.Tank = PrimaryTank.Export(plnt, True)
        Dim tk2 As TPD.Tank = SecondaryTank.Export(plnt, True)
        Dim dhw As TPD.DHWGroup = DHWGroup.TPDObject
        Dim pmp As TPD.Pump = Pump.Export(plnt, True)

        tk.SetPosition(offset.X + 200, offset.Y)
        tk2.SetPosition(offset.X + 200, offset.Y + 200)
        pmp.SetPosition(offset.X + 300, offset.Y)
        dhw.SetPosition(offset.X + 400, offset.Y)
        Jn.SetPosition(offset.X + 220, offset.Y + 220)
        Jn2.SetPosition(offset.X + 360, offset.Y + 70)

        Jn.SetDirection(CType(3, TPD.tpdDirection))
        Jn2.SetDirection(CType(1, TPD.tpdDirection))

        ' The pipes form one chain on port 1 of each part: first junction, secondary tank, primary
        ' tank, pump, DHW group, second junction.
        plnt.AddPipe(Jn, 1, tk2, 1)
        plnt.AddPipe(tk2, 1, tk, 1)
        plnt.AddPipe(tk, 1, pmp, 1)
        plnt.AddPipe(pmp, 1, dhw, 1)
        plnt.AddPipe(dhw, 1, Jn2, 1)
    End Sub

    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' Initialiser members are assigned in the order written, so the group, tanks and pump
        ' exist before CircuitLength runs its setter. The group comes from grps, and Dictionary
        ' indexing throws if this circuit's group has no entry.
        Dim C As New dcirc2Tank With {.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring, .Name = Name, .DHWGroup = grps(DHWGroup), .PrimaryTank = PrimaryTank.Clone(Nothing, srcs, Nothing, Nothing), .SecondaryTank = SecondaryTank.Clone(Nothing, srcs, Nothing, Nothing), .Pump = Pump.Clone(Nothing, srcs, Nothing, Nothing), .CircuitLength = CircuitLength}
        Dim oldRegs As BRUKL_DHWCirc = DHWGroup.RegsObject
        ' Of the old regs object, only the DHW type's Type value carries over; the clone's group
        ' receives a fresh BRUKL_DHWCirc.
        Dim newRegs As New BRUKL_DHWCirc
        newRegs.DHWType = New BRUKLDHWType(oldRegs.DHWType.Type)
        C.DHWGroup.RegsObject = newRegs

        Return C
    End Function

    ''' <summary>
    ''' This sets the backing field directly and serves as the callback through which SerialiseIndex
    ''' hands back the resolved group.
    ''' </summary>
    Public Sub SetDHWGroup(y As DHWGroup)
        DHWGroupField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("PrimaryTank", PrimaryTankField)
        node.Serialise("SecondaryTank", SecondaryTankField)
        node.Serialise("Pump", PumpField)
        ' The group is resolved against the plant room's DHWGroups list, not written inline like
        ' the tanks and pump.
        node.SerialiseIndex("DHWGroup", TheProject.Plantroom.DHWGroups, DHWGroupField, AddressOf SetDHWGroup)

        ' On writing, a group's back-link is pointed at this circuit.
        If node.Type = XmlWrapper.WRType.Write AndAlso DHWGroupField IsNot Nothing Then
            DHWGroupField.Circuit = Me
        End If

    End Sub

End Class

Public Class shwcircPort
    Inherits BaseCircuit

    Public Sub New()
        ' The pump starts at efficiency 1, while Port and SHWPanel stay Nothing until assigned;
        ' the CircuitLength setter needs all three.
        Name = rm.GetString("LBL_NewSHWCircuit")
        PumpField = New compPump
        PumpField.Efficiency = 1
    End Sub

    Public Overrides ReadOnly Property Components As ObjectModel.Collection(Of compBase)
        Get

            If Parent IsNot Nothing Then Return Parent.Components

            Return MyBase.Components
        End Get
    End Property

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.SHW_Port
        End Get
    End Property

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Overrides Sub Clear()
        If Parent IsNot Nothing Then
            Parent.Clear()
            Exit Sub
        End If

        ' This mirrors the tank circuit's Clear, but the panel is removed from the plant room's
        ' Renewables list.
        If SHWPanel IsNot Nothing Then
            SHWPanel.Circuit = Nothing
            If TheProject.Plantroom.Renewables.Contains(SHWPanel) Then TheProject.Plantroom.Renewables.Remove(SHWPanel)
        End If

        SHWPanel = Nothing
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return 4
        End Get
    End Property

    <OurCategory("LBL_Circuit")> <OurDisplayName("LBL_CircuitLength")>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            MyBase.CircuitLength = value
            ' For a length of 100 the panel gets 17 + 100/4 = 42, the port is fixed at 25, and the
            ' pump gets (42 + 25) / 0.712 ≈ 94.1.
            SHWPanel.DesignPressureDrop = 17 + CircuitLength / 4
            Me.Port.PressureDrop = 25
            Me.Pump.PeakPressure = (Me.SHWPanel.DesignPressureDrop + Me.Port.PressureDrop) / 0.712
        End Set
    End Property

    Private PortField As compPort = Nothing
    <OurCategory("LBL_Components")>
    Public Property Port As compPort
        Get
            Return PortField
        End Get
        Set(value As compPort)
            PortField = value
        End Set
    End Property

    Private PumpField As compPump = Nothing

    <OurCategory("LBL_Components")> <OurDisplayName("LBL_Pump")>
    Public Property Pump As compPump
        Get
            Return PumpField
        End Get
        Set(value As compPump)
            PumpField = value
        End Set
    End Property

    Private SHWField As SHWPanel = Nothing
    <OurCategory("LBL_Components")> <OurDisplayName("LBL_SHWPanel")>
    Public Property SHWPanel As SHWPanel
        Get
            Return SHWField
        End Get
        Set(value As SHWPanel)
            SHWField = value
        End Set
    End Property

    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        ' If the panel has no TPD object, the method adds nothing at all to the plant room.
        If SHWPanel.TPDObject Is Nothing Then Exit Sub
        Dim Pmp As TPD.Pump = Pump.Export(plnt, True)
        ' The pipes attach to the port's parent component, at the port's number, rather than to
        ' the port itself.
        Dim ptpart As TPD.PlantComponent = Port.Parent.TPDObject
        Dim PnlPt As TPD.SolarPanel = SHWPanel.TPDObject

        Pmp.SetPosition(offset.X + 100, offset.Y + 200)
        PnlPt.SetPosition(offset.X + 100, offset.Y + 260)

        PnlPt.SetDirection(CType(1, TPD.tpdDirection))

        ' Three pipes close a loop: panel to pump, pump into the parent's port, and the same port
        ' back to the panel.
        plnt.AddPipe(PnlPt, 1, Pmp, 1)
        plnt.AddPipe(Pmp, 1, ptpart, Port.PortNumber)
        plnt.AddPipe(ptpart, Port.PortNumber, PnlPt, 1)
    End Sub

    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim C As New shwcircPort
        C.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        C.Name = Name
        ' The panel is taken from renews, not cloned, and its Circuit is re-pointed at the new
        ' circuit, changing the mapped panel object.
        C.SHWPanel = renews(SHWPanel)
        C.SHWPanel.Circuit = C
        C.Pump = Pump.Clone(Nothing, srcs, Nothing, Nothing)
        C.Port = Port.Clone
        ' Length is set last so that the setter finds the panel, port and pump already in place.
        C.CircuitLength = CircuitLength

        Return C
    End Function

    Public Sub SetSHW(y As SHWPanel)
        SHWField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        ' The panel is resolved against the plant room's Renewables list through the SetSHW
        ' callback; the pump and port are serialised directly.
        Node.SerialiseIndex("SHW", TheProject.Plantroom.Renewables, SHWField, AddressOf SetSHW)
        Node.Serialise("Pump", PumpField)
        Node.Serialise("Port", PortField)

        ' As in the tank circuit, writing re-points the panel's Circuit at this circuit.
        If Node.Type = XmlWrapper.WRType.Write AndAlso SHWField IsNot Nothing Then
            SHWField.Circuit = Me
        End If
    End Sub


End Class
