''' <summary>
''' Models a solar hot-water loop that runs a SHWPanel through a pump into a numbered port on
''' another component and back to the panel. Setting CircuitLength recomputes the panel's design
''' pressure drop, the port's drop and the pump's peak pressure, so SHWPanel, Port and Pump must all
''' be assigned first. The constructor creates only the pump; the port and the panel arrive through
''' Clone or Serialise. The panel is stored as an index into PlantRoom.Renewables and is resolved
''' through SetSHW. A nested circuit uses its parent's components and its parent's clearing.
''' </summary>
Public Class shwcircPort
    Inherits BaseCircuit

    Public Sub New(parent As BaseCircuit)
        MyBase.New(parent)
        Name = RM.GetString("LBL_NewSHWCircuit")
        PumpField = New compPump(Me)
        ' A new circuit's pump starts with an efficiency of 1; Clone replaces this pump with a
        ' clone of the source's pump.
        Pump.Efficiency = 1

    End Sub

    Public Overrides ReadOnly Property Components As ObjectModel.Collection(Of compBase)
        Get
            If Parent IsNot Nothing Then
                Return Parent.Components
            End If
            Return MyBase.Components
        End Get
    End Property

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.SHW_Port
        End Get
    End Property

    Public Overrides Sub Clear()
        If Parent IsNot Nothing Then
            Parent.Clear()
            Return
        End If
        ' Unlinks the panel and drops it from PlantRoom.Renewables; the Contains check skips
        ' removal when the panel is no longer listed.
        If SHWPanel IsNot Nothing Then
            SHWPanel.Circuit = Nothing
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
            ' For a length of 40: the panel drop is 17 + 40 / 4 = 27, the port drop is 25, and the
            ' peak pressure is (27 + 25) / 0.712 ≈ 73.03.
            SHWPanel.DesignPressureDrop = 17 + CircuitLength / 4
            Port.PressureDrop = 25
            Pump.PeakPressure = (SHWPanel.DesignPressureDrop + Port.PressureDrop) / 0.712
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

    Private SHWField As SHWPanel = Nothing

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

    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Drawing.Point)

        ' If the panel has no TPD object, nothing is exported, including the pump.
        If SHWPanel.TPDObject Is Nothing Then
            Return
        End If

        Dim tpdPump As TPD.Pump
        tpdPump = Pump.Export(plnt, True)
        Dim tpdPort As TPD.PlantComponent
        ' The port itself is not exported; pipes attach to its parent's TPD object at
        ' Port.PortNumber, so that parent's TPD object must already exist.
        tpdPort = Port.Parent.TPDObject
        Dim tpdSHW As TPD.SolarPanel = SHWPanel.TPDObject

        tpdPump.SetPosition(offset.X + 100, offset.Y + 200)
        tpdSHW.SetPosition(offset.X + 100, offset.Y + 260)
        tpdSHW.SetDirection(CType(1, TPD.tpdDirection))

        ' The three pipes close a loop: panel to pump, pump to port, and port back to panel.
        plnt.AddPipe(tpdSHW, 1, tpdPump, 1)
        plnt.AddPipe(tpdPump, 1, tpdPort, Port.PortNumber)
        plnt.AddPipe(tpdPort, Port.PortNumber, tpdSHW, 1)
    End Sub

    Public Overrides Function Clone(parent As BaseCircuit, srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim dsType As New shwcircPort(parent)
        dsType.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring

        dsType.Name = Name
        ' renews must contain this panel; the mapped panel is then pointed at the clone.
        dsType.SHWPanel = renews(SHWPanel)
        dsType.SHWPanel.Circuit = dsType
        dsType.Pump = Pump.Clone(dsType, srcs, Nothing)
        dsType.Port = Port.Clone()
        ' Assigned after the panel, the pump and the port, because the setter uses all three.
        dsType.CircuitLength = CircuitLength

        Return dsType
    End Function

    Public Sub SetSHW(y As SHWPanel)
        SHWPanel = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.SerialiseIndex(Of Renewable)("SHW", PlantRoom.Renewables, SHWField, AddressOf SetSHW)
        node.Serialise(Of compPump)("Pump", PumpField, Me)
        node.Serialise(Of compPort)("Port", PortField, Me)
        ' When node.Type is 0 and a panel has been resolved, the panel's Circuit is set to this
        ' instance.
        If node.Type = 0 AndAlso SHWField IsNot Nothing Then
            SHWField.Circuit = Me
        End If
    End Sub

End Class
