' Builds an ASHRAE baseline system 6 on the parallel fan-powered VAV base class. Its central
' cooling coil is wired to a packaged heat pump circuit, and its heating and pre-heat coils to a
' direct-electric group. Plant is shared across systems. The creation constructor reuses the heat
' pump of another instance of this class and the electric group of any baseline 6, 8 or 10 system,
' and it creates and registers new plant only when no partner exists. ClearSystem applies the same
' sharing rules in reverse, while SetupMember gives each zone member fixed baseline defaults.
Imports TPDx.Model

Public Class npoPackVAVPFP
    Inherits sysPFPVAV

#Region "Private Vars"
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager
    ''' <summary>
    ''' Heat pump circuit shared by every instance of this class in a project; set by the
    ''' constructor, or by SetCoolCirc while a file is read.
    ''' </summary>
    Private coolCircField As hcHeatPump = Nothing
    ''' <summary>
    ''' Electric group shared with baseline 6, 8 and 10 systems; SetupMember puts each member's
    ''' radiator on it, so it must be set before members are configured.
    ''' </summary>
    Private heatCircField As ElecGroup = Nothing
#End Region

#Region "Constructors"
    ' Default constructor (requires initialisation)
    Public Sub New()
    End Sub

    ' Creation constructor
    Public Sub New(proj As Model)

        Dim onlySystem As Boolean = True
        Dim refGroup As RefGroup = Nothing
        Dim heatGroup As ElecGroup = Nothing

        ' Matches on the runtime class rather than Type, skips this instance, and adopts the first
        ' sibling's heat pump and refrigerant group.
        For Each sys In proj.Systems
            If sys IsNot Me And sys.GetType Is GetType(npoPackVAVPFP) Then
                onlySystem = False
                Dim sys6 = DirectCast(sys, npoPackVAVPFP)
                coolCircField = sys6.CoolingCircuit
                refGroup = coolCircField.RefrigerantGroup
                Exit For
            End If
        Next

        ' With no sibling, a new refrigerant group and heat pump are created, and the circuit is
        ' locked and registered with the plantroom; its sizing fractions of 1.15 for cooling and
        ' 1.25 for heating match those SetupMember gives each member.
        If onlySystem Then
            refGroup = New RefGroup
            coolCircField = New hcHeatPump(refGroup)
            coolCircField.Locked = True
            proj.Plantroom.Circuits.Add(coolCircField)
            coolCircField.HeatPump.CoolingSizeFraction = 1.15
            coolCircField.HeatPump.HeatingSizeFraction = 1.25
        End If

        onlySystem = True
        For Each sys In proj.Systems
            ' The first other baseline 6, 8 or 10 system supplies the electric group, and each
            ' Type value is DirectCast to the class that reports it, so a mismatch throws
            ' InvalidCastException. Example: in a project holding only a baseline 10 system, this
            ' system takes that system's HeatElec group while still getting a new heat pump above.
            If sys IsNot Me And (sys.Type = tpdxEnums.SystemType.sysBaseline6 Or sys.Type = tpdxEnums.SystemType.sysBaseline8 Or sys.Type = tpdxEnums.SystemType.sysBaseline10) Then
                onlySystem = False
                If sys.Type = tpdxEnums.SystemType.sysBaseline6 Then
                    Dim sys6 = DirectCast(sys, npoPackVAVPFP)
                    heatCircField = sys6.HeatingCircuit
                    heatGroup = heatCircField
                ElseIf sys.Type = tpdxEnums.SystemType.sysBaseline8 Then
                    Dim sys8 = DirectCast(sys, npoVAVPFP)
                    heatCircField = sys8.HeatingCircuit
                    heatGroup = heatCircField
                ElseIf sys.Type = tpdxEnums.SystemType.sysBaseline10 Then
                    Dim sys10 = DirectCast(sys, npoHeatingVentilation)
                    heatCircField = sys10.HeatElec
                    heatGroup = heatCircField
                End If
                Exit For
            End If
        Next

        ' With no heating partner, a direct-electric group is created, named from resources and
        ' added to the plantroom.
        If onlySystem Then
            heatGroup = New ElecGroup
            heatGroup.Name = rm.GetString("LBL_ElectricalGroupDirectElectric")
            heatCircField = heatGroup
            proj.Plantroom.ElectricGroups.Add(heatGroup)
        End If

        ' Runs whether the group was new or borrowed, so a shared refrigerant group is marked
        ' cooling-only too.
        refGroup.CoolingOnly = True

        ' The coils are wired only after both groups are resolved; the pre-heat coil shares the
        ' heating coil's electric group.
        CoolingCoil.RefrigerantGroup = refGroup
        HeatingCoil.ElecGroup = heatGroup
        PreHeatCoil.ElecGroup = heatGroup

    End Sub
#End Region

#Region "Properties"
    ' Just return the name - cooling group name can change

    Public ReadOnly Property CoolingCircuit() As BaseCircuit
        Get
            Return coolCircField
        End Get
    End Property

    Public ReadOnly Property HeatingCircuit() As ElecGroup
        Get
            Return heatCircField
        End Get
    End Property

    Public Overrides ReadOnly Property IsAshrae() As Boolean
        Get
            Return True
        End Get
    End Property

    ' System type
    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysBaseline6
        End Get
    End Property

    ' Type as text - full name
    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_ASHRAESys6FullName")
        End Get
    End Property

    ' Add a zone
    Public Overrides Sub AddZone(_zone As Zone)

        ' The base call creates the member, and the loop finds it by zone GUID; if none matches,
        ' no defaults are applied.
        MyBase.AddZone(_zone)

        ' Add a member for this zone
        Dim newMem As sysPFPVAVMember = Nothing
        For Each thisMem As sysPFPVAVMember In Members
            If thisMem.Zone.GUID = _zone.GUID Then
                newMem = thisMem
                Exit For
            End If
        Next

        ' we found the new member
        If newMem IsNot Nothing Then
            SetupMember(newMem)
        End If

    End Sub

    ' Select zones
    Public Overrides Property Zones() As ObjectModel.Collection(Of Zone)
        Get
            Return MyBase.Zones
        End Get
        Set(value As ObjectModel.Collection(Of Zone))

            ' Change the zones - goes through all zones and updates members
            MyBase.Zones = value

            ' Not serialising, so we are after a member's zone being changed
            ' Reset parameters to defaults for members
            For Each thisMem As sysPFPVAVMember In Members
                ' Every member is reset, not only new ones, so edits to existing members are
                ' overwritten whenever the zone list is assigned.
                SetupMember(thisMem)
            Next

        End Set
    End Property

    ' Set up this member based on our setups
    Private Sub SetupMember(_mem As sysPFPVAVMember)

        ' Radiator goes on the heating loop
        _mem.Radiator.ElecGroup = heatCircField ' HeatingCircuit
        _mem.CoolingCoil.SizeFraction = 1.15
        _mem.HeatingCoil.SizeFraction = 1.25
        _mem.Radiator.SizeFraction = 1.25

        ' The 20 goes through DeltaT_CfromF as a difference, while the 70 below goes through
        ' Temperature_CfromF as an absolute value; swapping the converters changes the result.
        _mem.HeatingCoil.DeltaT = DeltaT_CfromF(20)
        _mem.CoolingCoil.DeltaT = DeltaT_CfromF(20)

        ' Fan power and exchanger settings are fixed constants; the exchanger transfers both
        ' sensible and latent heat at 0.5 each.
        _mem.TerminalFan.SFP = 0.741608
        _mem.Exchanger.SensibleEfficiency = 0.5
        _mem.Exchanger.LatentEfficiency = 0.5
        _mem.Exchanger.EnthLatentExchange = True
        _mem.Optimiser.HighLimitShutoff = Temperature_CfromF(70)

    End Sub

    ' We have to clear our own coolGroup and heating group, if we require it - the default code will do that,
    ' depending on system type
    Public Overrides Sub ClearSystem(newType As tpdxEnums.SystemType)
        Dim onlySystem As Boolean = True

        onlySystem = True
        ' The electric group is kept when this system becomes baseline 8 or 10, which share it, or
        ' when another baseline 6, 8 or 10 system remains; only otherwise is it removed.
        If newType = tpdxEnums.SystemType.sysBaseline8 Or newType = tpdxEnums.SystemType.sysBaseline10 Then
            onlySystem = False
        Else
            For Each sys In tpdxGlobals.TheProject.Systems
                If sys IsNot Me And (sys.Type = tpdxEnums.SystemType.sysBaseline6 Or sys.Type = tpdxEnums.SystemType.sysBaseline8 Or sys.Type = tpdxEnums.SystemType.sysBaseline10) Then
                    onlySystem = False
                    Exit For
                End If
            Next
        End If
        If onlySystem Then
            TheProject.Plantroom.ElectricGroups.Remove(heatCircField)
        End If

        ' The heat pump is shared only among baseline 6 systems, so it and its refrigerant group
        ' go unless another one remains; newType plays no part here.
        onlySystem = True
        For Each sys In tpdxGlobals.TheProject.Systems
            If sys IsNot Me And sys.Type = tpdxEnums.SystemType.sysBaseline6 Then
                onlySystem = False
                Exit For
            End If
        Next
        If onlySystem Then
            TheProject.Plantroom.RefrigerantGroups.Remove(coolCircField.RefrigerantGroup)
            TheProject.Plantroom.Circuits.Remove(coolCircField)
        End If
    End Sub

    ' Update the store
    Public Overrides Sub UpdatePropertyTransferStore()
        ' Update makes an empty store and Apply discards it, so this class carries no properties
        ' through the store.
        PropertyTransferStore = New PropertyTransferStore
    End Sub

    ' Apply the store
    Public Overrides Sub ApplyPropertyTransferStore()
        PropertyTransferStore = Nothing
    End Sub

    ''' <summary>
    ''' Callback through which SerialiseIndex assigns the circuit resolved from its stored index on
    ''' read.
    ''' </summary>
    Public Sub SetCoolCirc(ByVal y As hcHeatPump)
        coolCircField = y
    End Sub

    Public Sub SetHeatCirc(ByVal y As ElecGroup)
        heatCircField = y
    End Sub
#End Region

#Region "Serialisation"
    ' Serialise / deserialise
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' Each circuit is stored as its index in the matching plantroom collection, so those
        ' collections must be in the same order on read as on write.
        node.SerialiseIndex("coolCirc", TheProject.Plantroom.Circuits, coolCircField, AddressOf Me.SetCoolCirc)
        node.SerialiseIndex("heatCirc", TheProject.Plantroom.ElectricGroups, heatCircField, AddressOf Me.SetHeatCirc)

        ' Only mimic post-creation on read
        If node.Type = XmlWrapper.WRType.Read Then
            ' Invoke the same initialisation code
            InitComponents()
        End If
    End Sub
#End Region
End Class
