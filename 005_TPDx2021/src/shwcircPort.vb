''' <summary>
''' Models a solar hot water loop made of an SHWPanel, a pump and a port on another component, and
''' exports that loop to a TPD.PlantRoom. When nested under a parent circuit, it uses the parent's
''' component list and hands Clear to the parent. The panel is linked back to this circuit through
''' its Circuit property, which Clone and Serialise both set again. The CircuitLength setter reads
''' SHWPanel, Port and Pump, so all three must be assigned before the length is set.
''' </summary>
Public Class shwcircPort
    Inherits BaseCircuit

    Private SHWField As SHWPanel = Nothing
    Private PumpField As compPump = Nothing
    Private PortField As compPort = Nothing

    Public Sub New(parent As BaseCircuit)
        MyBase.New(parent)
        Name = RM.GetString("LBL_NewSHWCircuit")
        PumpField = New compPump(Me)
        ' No port is created here, so Port stays Nothing until it is assigned.
        PumpField.Efficiency = 1.0
    End Sub

    Public Overrides ReadOnly Property Components As System.Collections.ObjectModel.Collection(Of compBase)
        Get
            If Parent IsNot Nothing Then
                ' With a parent, components are read from and added to the parent's collection.
                Return Parent.Components
            Else
                Return MyBase.Components
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.SHW_Port
        End Get
    End Property

    Public Overrides Sub Clear()
        If Parent IsNot Nothing Then
            ' The parent clears itself, and this circuit's own panel link is left untouched.
            Parent.Clear()
            Return
        End If
        If SHWPanel IsNot Nothing Then
            SHWPanel.Circuit = Nothing
            ' The panel is removed from the plant room's renewables only when it is listed there.
            If PlantRoom.Renewables.Contains(SHWPanel) Then
                PlantRoom.Renewables.Remove(SHWPanel)
            End If
        End If
        SHWPanel = Nothing
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return 0 + 4
        End Get
    End Property

    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_CircuitLength")>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            MyBase.CircuitLength = value
            ' For example, a length of 40 gives a panel drop of 17 + 40/4 = 27 and a port drop of
            ' 25, so the pump peak pressure is (27 + 25) / 0.712 ≈ 73.0.
            SHWPanel.DesignPressureDrop = 17 + CircuitLength / 4
            Port.PressureDrop = 25
            Pump.PeakPressure = (SHWPanel.DesignPressureDrop + Port.PressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Components")>
    Public Property Port As compPort
        Get
            Return PortField
        End Get
        Set(value As compPort)
            PortField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Pump")>
    Public Property Pump As compPump
        Get
            Return PumpField
        End Get
        Set(value As compPump)
            PumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SHWPanel")>
    Public Property SHWPanel As SHWPanel
        Get
            Return SHWField
        End Get
        Set(value As SHWPanel)
            SHWField = value
        End Set
    End Property

    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        ' Without an exported panel, nothing in this circuit is exported.
        If SHWPanel.TPDObject Is Nothing Then
            Return
        End If
        Dim p As TPD.Pump = DirectCast(Pump.Export(plnt, True), TPD.Pump)
        ' The port's TPD object comes from Port.Parent, so that parent must already have been
        ' exported.
        Dim prt As TPD.PlantComponent = DirectCast(Port.Parent.TPDObject, TPD.PlantComponent)
        Dim solp As TPD.SolarPanel = DirectCast(SHWPanel.TPDObject, TPD.SolarPanel)
        p.SetPosition(offset.X + 100, offset.Y + 200)
        solp.SetPosition(offset.X + 100, offset.Y + 260)
        solp.SetDirection(CType(1, TPD.tpdDirection))
        ' The three pipes close a ring: panel to pump, pump to port, and port back to panel.
        plnt.AddPipe(solp, 1, p, 1)
        plnt.AddPipe(p, 1, prt, Port.PortNumber)
        plnt.AddPipe(prt, Port.PortNumber, solp, 1)
    End Sub

    Public Overrides Function Clone(parent As BaseCircuit, srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim c As New shwcircPort(parent)
        c.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        c.Name = Name
        ' The panel is mapped to its copy through renews, and a panel missing from that map makes
        ' the indexer throw.
        c.SHWPanel = renews(SHWPanel)
        c.SHWPanel.Circuit = c
        c.Pump = Pump.Clone(c, srcs, Nothing)
        c.Port = Port.Clone
        ' The length is set last because its setter recalculates the pressures from the panel,
        ' port and pump set above.
        c.CircuitLength = CircuitLength
        Return c
    End Function

    Public Sub SetSHW(y As SHWPanel)
        SHWField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' The panel is saved as its position in PlantRoom.Renewables and restored through SetSHW.
        node.SerialiseIndex(Of Renewable)("SHW", PlantRoom.Renewables, SHWField, AddressOf SetSHW)
        node.Serialise(Of compPump)(NameOf(Pump), PumpField, Me)
        node.Serialise(Of compPort)(NameOf(Port), PortField, Me)
        ' On load, restore a panel's back-reference that serialisation does not carry.
        If node.Type = XmlWrapper.WRType.Read AndAlso SHWField IsNot Nothing Then
            SHWField.Circuit = Me
        End If
    End Sub
End Class
