Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' Natural ventilation system with no central plant. It holds one sysNatVentMember per zone, each
''' carrying that zone's heating.
''' </summary>
Public Class sysNatVent
    Inherits HVACSystem

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Sub New()
        MyBase.New()
    End Sub

    ''=======================================================================================================
    ''METHODS
    ''=======================================================================================================

#Region "Overrides"

#Region "Properties"


    ''' <summary>
    ''' Type enumeration
    ''' </summary>
    ''' <returns></returns>
    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides ReadOnly Property Type() As SystemType
        Get
            Return SystemType.sysNatVent
        End Get
    End Property

    ''' <summary>
    ''' Type as a string, deriving from Type
    ''' </summary>
    ''' <returns></returns>
    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_NaturalVentilation")
        End Get
    End Property

    ''' <summary>
    ''' Updates the group membership
    ''' </summary>
    ''' <returns></returns>
    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides Property Zones() As Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As Collections.ObjectModel.Collection(Of Zone))

            MyBase.Zones = value

            'Remove those members that are no longer relevant.
            For x As Integer = Members.Count - 1 To 0 Step -1
                Dim thisSysNatVentMember As sysNatVentMember = Members(x)
                If Not Zones.Contains(thisSysNatVentMember.Zone) Then
                    Members.Remove(thisSysNatVentMember)
                End If
            Next

            'Add copies of the UNG heating to the extra zone, so that it is ready for export.
            For x As Integer = Zones.Count - 1 To 0 Step -1
                Dim thisZone As Zone = Zones(x)
                thisZone.System = Me
                Dim found As Boolean = False
                For ixMember = 0 To Members.Count - 1
                    If Members(ixMember).Zone Is thisZone Then
                        found = True
                        Exit For
                    End If
                Next

                If Not found Then 'then this zone has a new member
                    Dim newMember As New sysNatVentMember(Me)
                    newMember.Zone = thisZone

                    Members.Add(newMember)

                End If
            Next


        End Set
    End Property

#End Region


    ''' <summary>
    ''' Add a zone to this system.
    ''' </summary>
    ''' <param name="_zone"></param>
    Public Overrides Sub AddZone(_zone As Zone)
        ' A zone already in Zones is ignored, so adding it twice creates no second member.
        If Not Zones.Contains(_zone) Then

            Zones.Add(_zone)
            _zone.System = Me

            'Make sure the zone has never been in this system before.
            'Only need to add the heating if the zone is completely new to the system.
            Dim found As Boolean = False
            For ixMember = 0 To Members.Count - 1
                If Members(ixMember).Zone Is _zone Then
                    found = True
                    Exit For
                End If
            Next

            If Not found Then 'then this zone has a new member
                Dim newMember As New sysNatVentMember(Me)
                newMember.Zone = _zone

                'Add a copy of the heating and components in the new zone, based on the heating and components in the first zone in members, which should be the original zone.
                If Members.Count > 0 Then
                    ' The first member is the template. With no members yet, the new member keeps
                    ' the default heating from its constructor.
                    Dim sourceMember As sysNatVentMember = Members.First
                    newMember.ZoneHeating = sourceMember.ZoneHeating.Clone(Me, Nothing, Nothing, Nothing)
                    newMember.Zone.System = Me
                    ' The clone is made without a group map, so the source group is reattached and
                    ' shared.
                    If sourceMember.ZoneHeating.Group IsNot Nothing Then
                        newMember.ZoneHeating.Group = sourceMember.ZoneHeating.Group
                    End If
                    ' Components still holds the heating created in the constructor, and assigning
                    ' ZoneHeating alone does not replace it.
                    newMember.InitComponents()
                End If

                Members.Add(newMember)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Export to report.
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="plant"></param>
    Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        Dim sys As TPD.System = plant.AddSystem
        sys.Name = TypeStr + " - " + Name

        'Set the GUID so the system can be identified on export to tasconv.
        GUID = sys.GUID
        sys.Multiplicity = Multiplicity

        ' Zones are laid out in one column at x 220 and y 50, 150, 250 and so on, in Members
        ' order.
        Dim x As Integer = 50
        For Each mbr As sysNatVentMember In Members
            Dim sz As TPD.SystemZone = mbr.Zone.Export(sys, True)
            Dim th As TPD.ZoneComponent = mbr.ZoneHeating.Export(sz, True)

            'Blank the ventilation flag.
            sz.Flags = sz.Flags And Not &H4

            sz.SetPosition(220, x)
            x += 100
        Next
    End Sub
    ''' <summary>
    ''' Naturally ventilation systems don't have internal gains applied.
    ''' </summary>
    ''' <param name="sched"></param>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        Return
    End Sub

    ''' <summary>
    ''' Duplicate this system and its properties
    ''' </summary>
    Public Overrides Function Clone(zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim newSystem As New sysNatVent

        'Copy the attributes. Zones and zone heating are handled separately below.
        newSystem.Description = Description
        newSystem.Multiplicity = Multiplicity
        newSystem.Name = Name
        ' The GUID is copied, so the clone and the original share it until Export assigns one from
        ' the plant system.
        newSystem.GUID = GUID
        newSystem.ExcludeFromExport = ExcludeFromExport

        'Add the matching zones from the tempdict to the zones for the new system.
        Dim zCol As New Collections.ObjectModel.Collection(Of Zone)
        For Each z As Zone In Me.Zones
            ' Every zone must be a key in zones under its GUID, or the lookup throws.
            zCol.Add(zones(z.GUID))
        Next
        ' Assigning Zones runs the setter above, which creates one default member per zone.
        newSystem.Zones = zCol

        'Change the system members to the version of the same zoning component in the new zone. It will already have been added automatically by zone assignment.
        For Each sysMbr As sysNatVentMember In newSystem.Members
            ' This finds the original member by the new zone's GUID. It relies on the zones
            ' dictionary returning zones that carry the original GUIDs.
            Dim sysNatVentMember As sysNatVentMember = FindMemberByGUID(sysMbr.Zone.GUID)
            sysMbr.ZoneHeating = sysNatVentMember.ZoneHeating.Clone(newSystem, Nothing, dcs, grps)
            sysMbr.Zone.System = newSystem
            ' Rebuilds Components so it lists the cloned heating instead of the default heating.
            sysMbr.InitComponents()
        Next
        If RegsObject IsNot Nothing Then
            newSystem.RegsObject = RegsObject.Clone
        End If

        Return newSystem
    End Function

    Public Overrides Sub UpdatePropertyTransferStore()

    End Sub


    Public Overrides Sub ApplyPropertyTransferStore()

    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)

        'Serialize attributes
        MyBase.Serialise(node)

        'Initialise components on deserialisation.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

#End Region

End Class
