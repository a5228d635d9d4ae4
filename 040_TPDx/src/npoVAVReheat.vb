' Models a VAV reheat system that reports itself as sysBaseline7, fed by a locked cooling circuit
' on a cool group and a locked heating circuit on a heat group. The cooling plant is shared with
' any other sysBaseline7 system or with a sysBaseline8 npoVAVPFP, but the heating plant is shared
' only with other sysBaseline7 systems. The constructor therefore adopts or creates each circuit
' separately before pointing the coils at their groups. ClearSystem follows the same sharing rules
' when it decides what plant to remove. SetupMember applies fixed settings to members from AddZone
' or the Zones setter, and Serialise stores both circuits as plantroom indexes.
Imports System.Collections.ObjectModel
Imports EDSL.Utility

Public Class npoVAVReheat
    Inherits sysVAV

    ''' <summary>
    ''' Holds the same object as another sysBaseline7 or sysBaseline8 system's cooling circuit when
    ''' one existed at construction.
    ''' </summary>
    Private coolCircField As npoCooling = Nothing

    ''' <summary>
    ''' Shared only with other sysBaseline7 systems.
    ''' </summary>
    Private heatCircField As npoHeating = Nothing

#Region " Property Grid Properties "

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager


#End Region

#Region " Constructors "


    ''' <summary>
    ''' Leaves both circuits unset; SetCoolCirc and SetHeatCirc must fill them before SetupMember or
    ''' ClearSystem use them.
    ''' </summary>
    Sub New()
    End Sub

    Sub New(proj As Model)

        Dim mustCreate As Boolean = True

        Dim CoolingGroup As CoolGroup = Nothing

        For Each item As HVACSystem In proj.Systems
            ' Matching is by reported Type, not by class: a sysBaseline7 system is cast to
            ' npoVAVReheat and a sysBaseline8 system to npoVAVPFP, so a system reporting either
            ' type must be that class or the cast throws.
            If item IsNot Me And (item.Type = tpdxEnums.SystemType.sysBaseline7 Or item.Type = tpdxEnums.SystemType.sysBaseline8) Then
                mustCreate = False
                If item.Type = tpdxEnums.SystemType.sysBaseline7 Then
                    With CType(item, npoVAVReheat)
                        coolCircField = CType(.CoolingCircuit, npoCooling)
                        CoolingGroup = coolCircField.CoolGroup
                    End With
                Else
                    With CType(item, npoVAVPFP)
                        coolCircField = CType(.CoolingCircuit, npoCooling)
                        CoolingGroup = coolCircField.CoolGroup
                    End With
                End If
                Exit For
            End If
        Next

        If mustCreate Then
            CoolingGroup = New CoolGroup
            coolCircField = New npoCooling(CoolingGroup, 7)

            coolCircField.Locked = True

            proj.Plantroom.Circuits.Add(coolCircField)
        End If
        ' Reset so that the heating search below decides creation on its own, separately from the
        ' cooling search.
        mustCreate = True
        Dim heatingGroup As HeatGroup = Nothing
        For Each item As HVACSystem In proj.Systems
            ' A project that holds only an npoVAVPFP therefore reuses that system's cooling
            ' circuit but gets a new heating circuit here.
            If item IsNot Me And item.Type = tpdxEnums.SystemType.sysBaseline7 Then
                mustCreate = False
                With CType(item, npoVAVReheat)
                    heatCircField = CType(.HeatingCircuit, npoHeating)
                    heatingGroup = heatCircField.HeatGroup
                End With
                Exit For
            End If
        Next

        If mustCreate Then
            heatingGroup = New HeatGroup
            heatCircField = New npoHeating(heatingGroup, 7)

            heatCircField.Locked = True

            proj.Plantroom.Circuits.Add(heatCircField)
        End If

        ' Unlike the packaged system, the cooling coil attaches to a CoolGroup rather than a
        ' refrigerant group, and no CoolingOnly flag is set.
        CoolingCoil.CoolGroup = CoolingGroup
        HeatingCoil.HeatingGroup = heatingGroup
        PreHeatCoil.HeatingGroup = heatingGroup


    End Sub

#End Region


    Public ReadOnly Property CoolingCircuit() As BaseCircuit
        Get
            Return coolCircField
        End Get
    End Property

    Public ReadOnly Property HeatingCircuit() As BaseCircuit
        Get
            Return heatCircField
        End Get
    End Property

    Public Overrides ReadOnly Property IsAshrae() As Boolean
        Get
            Return True
        End Get
    End Property

    <OurCategory("LBL_System")>
    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysBaseline7
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_ASHRAESys7FullName")
        End Get
    End Property

    Public Overrides Sub AddZone(ByVal _zone As Zone)
        MyBase.AddZone(_zone)

        Dim newMem As sysVAVMember = Nothing

        ' Only the member for the added zone is configured; the loop casts every member to
        ' sysVAVMember.
        For Each member As sysVAVMember In Members
            If member.Zone.GUID = _zone.GUID Then
                newMem = member
                Exit For
            End If
        Next

        If newMem IsNot Nothing Then
            SetupMember(newMem)

        End If

    End Sub

    Public Overrides Property Zones() As Collection(Of Zone)
        Get
            Return MyBase.Zones
        End Get
        Set(value As Collection(Of Zone))
            ' Reassigning zones runs SetupMember on all members again, which resets values edited
            ' on them.
            MyBase.Zones = value

            For Each member As sysVAVMember In Members
                SetupMember(member)
            Next
        End Set
    End Property


    Private Sub SetupMember(ByVal _mem As sysVAVMember)
        ' Needs heatCircField assigned; the remaining settings repeat the values that
        ' npoPackVAVReheat.SetupMember uses, and the shared coils, exchanger and optimiser receive
        ' them once per member.
        _mem.Radiator.Group = heatCircField.HeatGroup
        _mem.CoolingCoil.SizeFraction = 1.15
        _mem.HeatingCoil.SizeFraction = 1.25
        _mem.Radiator.SizeFraction = 1.25
        _mem.HeatingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20.0)
        _mem.CoolingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20.0)

        _mem.Exchanger.SensibleEfficiency = 0.5
        _mem.Exchanger.LatentEfficiency = 0.5
        _mem.Exchanger.EnthLatentExchange = True

        _mem.Optimiser.HighLimitShutoff = tpdxMisc.Temperature_CfromF(70.0)
    End Sub

    Public Overrides Sub ClearSystem(newType As tpdxEnums.SystemType)

        Dim doDel As Boolean = True

        ' A change to sysBaseline8 keeps the cooling plant whatever other systems exist, since
        ' that type also shares it. Otherwise the cooling plant goes only when no other
        ' sysBaseline7 or sysBaseline8 system remains.
        If newType = tpdxEnums.SystemType.sysBaseline8 Then
            doDel = False
        Else
            For Each item As HVACSystem In TheProject.Systems
                If item IsNot Me And
                        (item.Type = tpdxEnums.SystemType.sysBaseline7 Or
                         item.Type = tpdxEnums.SystemType.sysBaseline8) Then
                    doDel = False
                    Exit For
                End If
            Next
        End If
        If doDel Then
            TheProject.Plantroom.CoolGroups.Remove(coolCircField.CoolGroup)
            TheProject.Plantroom.Circuits.Remove(coolCircField)
        End If
        ' Heating is judged separately and ignores newType, so it is removed unless another
        ' sysBaseline7 system remains. For example, with this system plus one npoVAVPFP, cleared
        ' with newType sysBaseline8, cooling is kept and heating is removed.
        doDel = True
        For Each item As HVACSystem In TheProject.Systems
            If item IsNot Me And item.Type = tpdxEnums.SystemType.sysBaseline7 Then
                doDel = False
                Exit For
            End If
        Next

        If doDel Then
            TheProject.Plantroom.HeatGroups.Remove(heatCircField.HeatGroup)
            TheProject.Plantroom.Circuits.Remove(heatCircField)
        End If

    End Sub

    ''' <summary>
    ''' The store is created empty and dropped in ApplyPropertyTransferStore, so no settings carry
    ''' over across a type change.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        PropertyTransferStore = New PropertyTransferStore

    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()

        PropertyTransferStore = Nothing

    End Sub

    ''' <summary>
    ''' SerialiseIndex callback that restores the circuit on read.
    ''' </summary>
    Public Sub SetCoolCirc(ByVal y As npoCooling)
        coolCircField = y
    End Sub

    Public Sub SetHeatCirc(ByVal y As npoHeating)
        heatCircField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        ' Circuit indexes refer to TheProject.Plantroom.Circuits, so that list must hold the same
        ' circuits in the same order when reading.
        node.SerialiseIndex(Of BaseCircuit)("coolCirc", TheProject.Plantroom.Circuits, coolCircField, AddressOf SetCoolCirc)
        node.SerialiseIndex(Of BaseCircuit)("heatCirc", TheProject.Plantroom.Circuits, heatCircField, AddressOf SetHeatCirc)

        If node.Type = XmlWrapper.WRType.Read Then
            ' Rebuilds the component list after a read.
            InitComponents()
        End If
    End Sub

End Class
