' Models a packaged VAV reheat system that reports itself as sysBaseline5. Its cooling comes from
' a locked heat-pump circuit on a refrigerant group, and its heating comes from a locked heating
' circuit on a heat group. The project constructor either adopts the circuits of another
' npoPackVAVReheat already in the project or creates and registers a new pair, then points the
' cooling, heating and preheat coils at those groups. Each member found by AddZone or by the Zones
' setter goes through SetupMember for fixed sizing and coil settings. ClearSystem removes the
' shared plant only when no other sysBaseline5 system remains, and Serialise stores both circuits
' as indexes into the plantroom circuit list.
Imports System.Collections.ObjectModel
Imports EDSL.Utility

Public Class npoPackVAVReheat
    Inherits sysVAV

    ''' <summary>
    ''' Holds the same object as another npoPackVAVReheat's circuit when one existed at
    ''' construction, so a change here affects both systems.
    ''' </summary>
    Private coolCircField As hcHeatPump = Nothing

    Private heatCircField As npoHeating = Nothing

#Region " Property Grid Properties "

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

#End Region

#Region " Constructors "


    ''' <summary>
    ''' Leaves both circuit fields Nothing; SetCoolCirc and SetHeatCirc must fill them before
    ''' SetupMember or ClearSystem use them.
    ''' </summary>
    Sub New()
    End Sub

    Sub New(proj As Model)

        Dim mustCreate As Boolean = True

        Dim CoolingGroup As RefGroup = Nothing
        Dim heatingGroup As HeatGroup = Nothing
        For Each item As HVACSystem In proj.Systems
            ' The GetType comparison accepts only an exact npoPackVAVReheat, not a derived class,
            ' and the first match wins.
            If item IsNot Me And item.GetType() Is GetType(npoPackVAVReheat) Then
                mustCreate = False
                With CType(item, npoPackVAVReheat)
                    ' The other system's circuit objects are reused rather than copied, so both
                    ' systems sit on one refrigerant group and one heat group.
                    coolCircField = CType(.CoolingCircuit, hcHeatPump)
                    heatCircField = CType(.HeatingCircuit, npoHeating)
                    CoolingGroup = coolCircField.RefrigerantGroup
                    heatingGroup = heatCircField.HeatGroup

                End With
                Exit For
            End If
        Next

        If mustCreate Then
            CoolingGroup = New RefGroup
            heatingGroup = New HeatGroup
            coolCircField = New hcHeatPump(CoolingGroup)
            heatCircField = New npoHeating(heatingGroup, 5)

            coolCircField.Locked = True
            heatCircField.Locked = True

            proj.Plantroom.Circuits.Add(coolCircField)
            proj.Plantroom.Circuits.Add(heatCircField)

            ' These 1.15 and 1.25 fractions are the same values that SetupMember gives the member
            ' cooling and heating coils.
            coolCircField.HeatPump.CoolingSizeFraction = 1.15
            coolCircField.HeatPump.HeatingSizeFraction = 1.25
        End If

        ' This runs on both paths, so an adopted refrigerant group is also forced to cooling only.
        CoolingGroup.CoolingOnly = True

        CoolingCoil.RefrigerantGroup = CoolingGroup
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
            Return tpdxEnums.SystemType.sysBaseline5
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_ASHRAESys5FullName")
        End Get
    End Property

    Public Overrides Sub AddZone(ByVal _zone As Zone)
        MyBase.AddZone(_zone)

        Dim newMem As npoPackVAVReheatMember = Nothing

        ' The typed loop casts every entry of Members to npoPackVAVReheatMember; only the member
        ' whose zone GUID matches the new zone is configured, and if none matches, nothing is set
        ' up.
        For Each member As npoPackVAVReheatMember In Members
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
            ' Replacing the zone set runs SetupMember on every member again, which overwrites
            ' sizing or exchanger values edited on them earlier.
            MyBase.Zones = value

            For Each member As npoPackVAVReheatMember In Members
                SetupMember(member)
            Next
        End Set
    End Property


    Private Sub SetupMember(ByVal _mem As npoPackVAVReheatMember)
        ' Needs heatCircField assigned; the emitter joins the heat group that the constructor also
        ' gave the heating and preheat coils.
        _mem.Radiator.Group = heatCircField.HeatGroup

        ' On the member, HeatingCoil, CoolingCoil, Exchanger and Optimiser forward to this
        ' system's components, so every member rewrites the same shared objects with the same
        ' values.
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

        ' Plant stays while any other sysBaseline5 system exists, because such a system shares
        ' these circuits and groups.
        For Each item As HVACSystem In TheProject.Systems
            If item IsNot Me And
                    item.Type = tpdxEnums.SystemType.sysBaseline5 Then
                doDel = False
                Exit For
            End If
        Next

        If doDel Then
            TheProject.Plantroom.HeatGroups.Remove(heatCircField.HeatGroup)
            TheProject.Plantroom.RefrigerantGroups.Remove(coolCircField.RefrigerantGroup)

            TheProject.Plantroom.Circuits.Remove(heatCircField)
            TheProject.Plantroom.Circuits.Remove(coolCircField)

        End If


    End Sub

    Public Overrides Sub UpdatePropertyTransferStore()
        ' The store is created empty and is dropped in ApplyPropertyTransferStore, so no settings
        ' carry over across a type change.
        PropertyTransferStore = New PropertyTransferStore

    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()

        PropertyTransferStore = Nothing

    End Sub

    ''' <summary>
    ''' Callback that SerialiseIndex uses to set the circuit when reading.
    ''' </summary>
    Public Sub SetCoolCirc(ByVal y As hcHeatPump)
        coolCircField = y
    End Sub

    Public Sub SetHeatCirc(ByVal y As npoHeating)
        heatCircField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        ' Each circuit is stored as its position in TheProject.Plantroom.Circuits, so that list
        ' must hold the same circuits in the same order when reading.
        node.SerialiseIndex(Of BaseCircuit)("coolCirc", TheProject.Plantroom.Circuits, coolCircField, AddressOf SetCoolCirc)
        node.SerialiseIndex(Of BaseCircuit)("heatCirc", TheProject.Plantroom.Circuits, heatCircField, AddressOf SetHeatCirc)

        If node.Type = XmlWrapper.WRType.Read Then
            ' After a read, the component list is rebuilt from the restored fields.
            InitComponents()
        End If
    End Sub

End Class
