''' <summary>
''' Models an absorption cooling circuit, made of an absorption chiller, a backup chiller and a
''' pump, that serves one cooling group held by reference and linked back to the circuit. Setting
''' the circuit length recalculates the group's design pressure drop and the pump's peak pressure,
''' so the cool group must be assigned before the length. Export places the components at fixed
''' offsets and pipes them into one loop. Clone rebuilds the circuit against mapped groups and
''' sources. Serialise writes the components and stores the group as an index into the plant room's
''' cool groups.
''' </summary>
Public Class ccircAbs
    Inherits BaseCircuit

    Sub New()
        ' Field initialisers run before the constructor body, so rm is already set when the
        ' resource name is read here.
        Name = rm.GetString("LBL_NewCoolCircuit")
    End Sub

    Private ChillerField As New compAbsChiller
    Private BackupChillerField As New compChiller
    Private PumpField As New compPump
    Private CoolGroupField As CoolGroup = Nothing

    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.C_Abs
        End Get
    End Property

    Public Overrides ReadOnly Property Components As ObjectModel.Collection(Of compBase)
        Get
            ' A circuit with a parent reports the parent's component collection instead of its
            ' own.
            If Parent IsNot Nothing Then Return Parent.Components
            Return MyBase.Components
        End Get
    End Property

    Public Overrides Sub Clear()

        ' A parented circuit hands the whole clear to its parent and does nothing itself.
        If Parent IsNot Nothing Then Parent.Clear() : Exit Sub

        ' The group is unlinked from this circuit and dropped from the plant room list, so neither
        ' side keeps hold of the other.
        If CoolGroup IsNot Nothing Then
            CoolGroup.Circuit = Nothing
            If TheProject.Plantroom.CoolGroups.Contains(CoolGroup) Then
                TheProject.Plantroom.CoolGroups.Remove(CoolGroup)
            End If
        End If

        CoolGroup = Nothing

    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return 2
        End Get
    End Property

    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(v As Double)
            MyBase.CircuitLength = v
            ' For a length of 100 the group drop becomes 17 + 25 = 42 and the pump peak (42 + 25)
            ' / 0.712, about 94.1; CoolGroup and Chiller must already be set or this throws.
            CoolGroup.DesignPressureDrop = 17 + (CircuitLength / 4)
            Chiller.RightPort.PressureDrop = 25
            Pump.PeakPressure = (CoolGroup.DesignPressureDrop + Chiller.RightPort.PressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_ChillerCircuitLength")> _
    Public Property CircuitLengthConv As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(v As String)
            ' Setting the text goes through CircuitLength, so the pressure values are recalculated
            ' too.
            Dim db As Double = Converter.GetValueByString(v, 12, -1, 0)
            CircuitLength = db
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_AbsorptionChiller")> _
    Public Property Chiller As compAbsChiller
        Get
            Return ChillerField
        End Get
        Set(v As compAbsChiller)
            ChillerField = v
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_BackupChiller")> _
    Public Property BackupChiller As compChiller
        Get
            Return BackupChillerField
        End Get
        Set(v As compChiller)
            BackupChillerField = v
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Pump")> _
    Public Property Pump As compPump
        Get
            Return PumpField
        End Get
        Set(v As compPump)
            PumpField = v
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingGroup")> _
    Public Property CoolGroup As CoolGroup
        Get
            Return CoolGroupField
        End Get
        Set(v As CoolGroup)
            CoolGroupField = v
        End Set
    End Property

    Overrides Sub Export(plnt As TPD.PlantRoom, offset As System.Drawing.Point)

        Dim ch = CType(Chiller.Export(plnt, True), TPD.AbsorptionChiller)
        Dim ch2 = CType(BackupChiller.Export(plnt, True), TPD.MultiChiller)

        ch.Duty.Method = TPD.tpdSizeMethod.ccSpecified
        ch2.Duty.Method = TPD.tpdSizeMethod.ccSpecified

        ' Unlike the chillers and pump, the group is not exported here; its existing TPDObject is
        ' used, so it must have been created beforehand.
        Dim g = CType(CoolGroup.TPDObject, TPD.CoolingGroup)
        Dim p = CType(Pump.Export(plnt, True), TPD.Pump)

        ch.SetPosition(offset.X + 130, offset.Y + 310)
        ch2.SetPosition(offset.X + 230, offset.Y + 310)
        p.SetPosition(offset.X + 90, offset.Y + 370)
        g.SetPosition(offset.X + 30, offset.Y + 460)

        ch.SetDirection(TPD.tpdDirection.tpdLeft)
        ch2.SetDirection(TPD.tpdDirection.tpdLeft)
        g.SetDirection(TPD.tpdDirection.tpdLeft)

        ' The four pipes close one loop: pump to chiller port 2, on to the backup chiller, through
        ' the group and back to the pump.
        plnt.AddPipe(p, 1, ch, 2)
        plnt.AddPipe(ch, 2, ch2, 1)
        plnt.AddPipe(ch2, 1, g, 1)
        plnt.AddPipe(g, 1, p, 1)

    End Sub

    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' CoolGroup is listed before CircuitLength because the initialiser assigns in order and
        ' the length setter reads the group; a group missing from grps makes the indexer throw.
        Dim c As ccircAbs = New ccircAbs() With {
            .BRUKL_HVACMonitoring = BRUKL_HVACMonitoring,
            .Name = Name,
            .CoolGroup = CType(grps(CoolGroup), CoolGroup),
            .Chiller = CType(Chiller.Clone(Nothing, srcs, Nothing, Nothing), compAbsChiller),
            .BackupChiller = CType(BackupChiller.Clone(Nothing, srcs, Nothing, Nothing), compChiller),
            .Pump = CType(Pump.Clone(Nothing, srcs, Nothing, Nothing), compPump),
            .CircuitLength = CircuitLength
        }

        ' The mapped group gets a fresh regulations object that copies only the cooling type from
        ' the source group's, replacing whatever it held.
        Dim x As BRUKL_CoolCirc = CType(Me.CoolGroup.RegsObject, BRUKL_CoolCirc)
        Dim y As New BRUKL_CoolCirc()
        y.CoolingType = New BRUKLCoolingType(x.CoolingType.Type)
        c.CoolGroup.RegsObject = y

        Return c
    End Function

    ''' <summary>
    ''' Sets the field directly; SerialiseIndex uses it as the callback that hands back the group it
    ''' resolves on read.
    ''' </summary>
    Public Sub SetCoolGroup(y As CoolGroup)
        CoolGroupField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Chiller", ChillerField)
        node.Serialise("BackupChiller", BackupChillerField)
        node.Serialise("Pump", PumpField)
        ' The group is stored as its position in the plant room's CoolGroups rather than as a
        ' copy.
        node.SerialiseIndex("CoolGroup", TheProject.Plantroom.CoolGroups, CoolGroupField, AddressOf SetCoolGroup)
        ' On read, a group the index resolved is linked back to this circuit; a circuit saved
        ' without its group loads without one.
        If node.Type = XmlWrapper.WRType.Read AndAlso CoolGroupField IsNot Nothing Then
            CoolGroupField.Circuit = Me
        End If
    End Sub

End Class
