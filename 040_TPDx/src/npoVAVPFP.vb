' Builds an ASHRAE baseline system 8 on the parallel fan-powered VAV base class, with its central
' cooling coil on an npoCooling circuit and its heating and pre-heat coils on a direct-electric
' group. The cooling circuit is shared with baseline 7 and 8 systems, and the electric group with
' baseline 6, 8 and 10 systems. The creation constructor borrows from the first matching system
' and creates and registers new plant only when there is none. ClearSystem reverses those rules
' and also counts the type the system is about to become. Zone members get fixed defaults via
' SetupMember.
Imports System.ComponentModel
Imports TPDx.Model

Public Class npoVAVPFP
    Inherits sysPFPVAV

#Region "Private Vars"
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager
    ''' <summary>
    ''' Cooling circuit shared with baseline 7 and 8 systems; assigned by the constructor, or by
    ''' SetCoolCirc on read.
    ''' </summary>
    Private coolCircField As npoCooling = Nothing
    ''' <summary>
    ''' Electric group shared with baseline 6, 8 and 10 systems; SetupMember also puts each member's
    ''' radiator on it.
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
        Dim coolGroup As CoolGroup = Nothing
        Dim heatGroup As ElecGroup = Nothing

        For Each sys In proj.Systems
            ' Takes the first other baseline 7 or 8 system: a baseline 8 partner is this class,
            ' while a baseline 7 partner is cast to npoVAVReheat. Either way, the cool group comes
            ' from the borrowed circuit. Example: adding this system beside an existing baseline 7
            ' system reuses that system's cooling circuit, so both feed one plant.
            If sys IsNot Me And (sys.Type = tpdxEnums.SystemType.sysBaseline7 Or sys.Type = tpdxEnums.SystemType.sysBaseline8) Then
                onlySystem = False
                If sys.Type = tpdxEnums.SystemType.sysBaseline8 Then
                    Dim sys8 As npoVAVPFP = sys
                    coolCircField = sys8.CoolingCircuit
                Else
                    Dim sys7 = DirectCast(sys, npoVAVReheat)
                    coolCircField = sys7.CoolingCircuit
                End If
                coolGroup = coolCircField.CoolGroup
                Exit For
            End If
        Next

        ' With no partner, a cool group and a locked npoCooling circuit are created, and the
        ' circuit is added to the plantroom.
        If onlySystem Then
            coolGroup = New CoolGroup
            coolCircField = New npoCooling(coolGroup, 8)
            coolCircField.Locked = True
            proj.Plantroom.Circuits.Add(coolCircField)
        End If

        onlySystem = True
        For Each sys In proj.Systems
            ' The same search as the baseline 6 system makes, so baseline 6, 8 and 10 systems all
            ' end on one electric group; each Type is DirectCast to the class that reports it, and
            ' a mismatch throws InvalidCastException.
            If sys IsNot Me And (sys.Type = tpdxEnums.SystemType.sysBaseline6 Or
                                 sys.Type = tpdxEnums.SystemType.sysBaseline8 Or
                                 sys.Type = tpdxEnums.SystemType.sysBaseline10) Then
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
        ' registered.
        If onlySystem Then
            heatGroup = New ElecGroup
            heatGroup.Name = rm.GetString("LBL_ElectricalGroupDirectElectric")
            heatCircField = heatGroup
            proj.Plantroom.ElectricGroups.Add(heatCircField)
        End If

        ' The central coils are wired only after both groups are resolved, and the pre-heat coil
        ' shares the heating coil's group.
        CoolingCoil.CoolGroup = coolGroup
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
    <Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysBaseline8
        End Get
    End Property

    ' Type as text - full name
    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_ASHRAESys8FullName")
        End Get
    End Property

    ' Add a zone
    Public Overrides Sub AddZone(_zone As Zone)

        ' The base call creates the member, and the loop finds it by zone GUID; with no match, no
        ' defaults are applied.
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
                ' All members are reset, so edits to existing members are lost whenever the zone
                ' list is assigned.
                SetupMember(thisMem)
            Next

        End Set
    End Property

    ' Set up this member based on our setups
    Private Sub SetupMember(_mem As sysPFPVAVMember)

        ' Radiator goes on the heating loop
        _mem.Radiator.ElecGroup = heatCircField ' HeatingCircuit
        ' Cooling coils are sized at 1.15 and the heating coil and radiator at 1.25.
        _mem.CoolingCoil.SizeFraction = 1.15
        _mem.HeatingCoil.SizeFraction = 1.25
        _mem.Radiator.SizeFraction = 1.25

        ' The 20 is converted as a temperature difference, while the 70 below is converted as an
        ' absolute temperature by a different function.
        _mem.HeatingCoil.DeltaT = DeltaT_CfromF(20)
        _mem.CoolingCoil.DeltaT = DeltaT_CfromF(20)

        ' Fixed fan power and exchanger constants; the exchanger handles sensible and latent heat
        ' at 0.5 each.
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

        ' Cooling plant stays if this system is turning into baseline 7, which shares it, or if
        ' another baseline 7 or 8 system remains. Example: with one other baseline 8 system
        ' present, changing this one to baseline 6 leaves the cooling circuit and cool group in
        ' place.
        If newType = tpdxEnums.SystemType.sysBaseline7 Then
            onlySystem = False
        Else
            For Each sys In tpdxGlobals.TheProject.Systems
                If sys IsNot Me And (sys.Type = tpdxEnums.SystemType.sysBaseline7 Or sys.Type = tpdxEnums.SystemType.sysBaseline8) Then
                    onlySystem = False
                    Exit For
                End If
            Next
        End If

        If onlySystem Then
            TheProject.Plantroom.CoolGroups.Remove(coolCircField.CoolGroup)
            TheProject.Plantroom.Circuits.Remove(coolCircField)
        End If

        onlySystem = True
        ' Heating plant stays if the new type is baseline 6 or 10, or if another baseline 6, 8 or
        ' 10 system remains; otherwise the electric group is removed from the plantroom.
        If newType = tpdxEnums.SystemType.sysBaseline6 Or newType = tpdxEnums.SystemType.sysBaseline10 Then
            onlySystem = False
        Else
            For Each sys In tpdxGlobals.TheProject.Systems
                If sys IsNot Me And (sys.Type = tpdxEnums.SystemType.sysBaseline6 Or
                                     sys.Type = tpdxEnums.SystemType.sysBaseline8 Or
                                     sys.Type = tpdxEnums.SystemType.sysBaseline10) Then
                    onlySystem = False
                    Exit For
                End If
            Next
        End If
        If onlySystem Then
            TheProject.Plantroom.ElectricGroups.Remove(heatCircField)
        End If

    End Sub

    ' Update the store
    Public Overrides Sub UpdatePropertyTransferStore()
        ' The store is created empty and later discarded, so nothing is carried through it for
        ' this class.
        PropertyTransferStore = New PropertyTransferStore
    End Sub

    ' Apply the store
    Public Overrides Sub ApplyPropertyTransferStore()
        PropertyTransferStore = Nothing
    End Sub

    ''' <summary>
    ''' Callback used by SerialiseIndex to assign the circuit resolved on read.
    ''' </summary>
    Public Sub SetCoolCirc(ByVal y As npoCooling)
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
        ' Circuits are stored as indexes into plantroom collections, so those collections must
        ' keep the same order between write and read.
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
