' A concrete system bound to one Model, holding a list of zones, per-zone members and an optional
' regulation object. On export it pushes component settings to the TPD plant objects. Zones are
' linked both ways: the system keeps the list and each zone's System points back, and AddZone,
' RemoveZone and the Zones setter set those links. InitComponents and InitSpecial pass down to
' every member, and each member's parent is set before it initialises. Serialise calls the base
' writer first and then stores zones as positions in the project's zone list rather than as
' copies.
Imports System.ComponentModel
Imports TPD

Public Class HVACSystem
   Inherits HVACBase
    ''' <summary>
    ''' A regulation object is created only when LCUKBR returns true; otherwise RegsObject stays
    ''' Nothing until it is set.
    ''' </summary>
    Public Sub New(model As Model)
        MyBase.New()
        Me.ModelField = model
        TasAssert(model IsNot Nothing)
        If LCUKBR() Then
            Me.RegulationObjectField = New BRUKL_System(model)
        End If
    End Sub

    Private ModelField As Model

    <Browsable(False)>
    Public Overrides ReadOnly Property Project As Model
        Get
            Return ModelField
        End Get
    End Property

#Region " IXmlSerialise "
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Name",NameField)
        node.Serialise("Description",DescriptionField)
        node.Serialise("Multiplicity",MultiplicityField)
        ' The regulation object is read or written with the project passed as context, and each
        ' member is read or written with this system as context.
        node.SerialiseGeneric(Of RegulationObject)("RegulationObject", RegulationObjectField, Project)
        node.SerialiseGeneric(Of HVACSystemMember)("Member", MembersField, Me)
        node.SerialiseIndex("Zone", Project.Zones, ZonesField)
    End Sub

#End Region

#Region " Properties: Base "

    Private NameField As String = ""
    <OurCategory("LBL_System"), OurDisplayName("LBL_Name")>
    Public Overrides Property Name() As String
        Get
            Return NameField
        End Get
        Set(Value As String)
            NameField = Value
        End Set
    End Property

    Private DescriptionField As String = ""
    <OurCategory("LBL_System"), OurDisplayName("LBL_Description")>
    Public Property Description() As String
        Get
            Return DescriptionField
        End Get
        Set(Value As String)
            DescriptionField = Value
        End Set
    End Property

    <OurCategory("LBL_System"), Browsable(False)>
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysUnassigned
        End Get
    End Property

    Private MultiplicityField As Integer = 0
    <Browsable(False), OurCategory("LBL_System"), OurDisplayName("LBL_Multiplicity")>
    Public Property Multiplicity() As Integer
        Get
            Return MultiplicityField
        End Get
        Set(ByVal Value As Integer)
            MultiplicityField = Value
        End Set
    End Property

    Private RegulationObjectField As RegulationObject = Nothing
    Public Overrides Property RegsObject() As RegulationObject
        Get
            Return RegulationObjectField
        End Get
        Set(value As RegulationObject)
            RegulationObjectField = value
        End Set
    End Property

    <OurCategory("LBL_System"), Browsable(False)>
    Public Overridable Property Zones As Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As Collections.ObjectModel.Collection(Of Zone))
            ' Every zone in the new list is pointed at this system. Zones that were only in the
            ' old list keep whatever System they already had.
            ZonesField = value
            For Each z As Zone In ZonesField
                z.System = Me
            Next
        End Set
    End Property
    Protected ZonesField As New Collections.ObjectModel.Collection(Of Zone)

    ''' <summary>
    ''' Only runs for the Systems client and only when the system has zones; otherwise the plant
    ''' objects are left as they are.
    ''' </summary>
    Public Overridable Sub Export(plant As TPD.PlantRoom)
        If LaunchClient = LaunchClientType.Systems Then
            ' The count is used as a condition, so any nonzero number of zones counts as True.
            If Zones.Count Then
                For Each com In Components
                    Select Case com.ComponentType
                        Case tpdxEnums.ComponentType.CoolCoil
                            Dim ce = CType(com,CompCoolCoil)
                            Dim en = CType(ce.TPDObject, TPD.CoolingCoil)
                            If ce.CoolGroup IsNot Nothing
                                en.SetCoolingGroup(ce.CoolGroup.TPDObject)
                            Else
                                en.RemoveCoolingGroup()
                            End If
                            ' The design condition is mapped to a case: none gives 1, a multi
                            ' condition gives 2 and a single condition gives 0, which falls to
                            ' Case Else. For example, a coil with one single condition has every
                            ' condition cleared from its TPD duty and then that one added, so the
                            ' duty ends up holding exactly one.
                            Select Case If(ce.DesignCondition Is Nothing, 1,(If(ce.DesignCondition.IsMulti, 2, 0)))
                                Case 1
                                    ' Index 1 is removed until the count reaches 0, which empties
                                    ' the duty; case 1 leaves it empty.
                                    Do While en.Duty.GetDesignConditionCount > 0
                                        en.Duty.RemoveDesignCondition(en.Duty.GetDesignCondition(1))
                                    Loop
                                Case 2
                                    ' Nothing to do...
                                Case Else
                                    Do While en.Duty.GetDesignConditionCount > 0
                                        en.Duty.RemoveDesignCondition(en.Duty.GetDesignCondition(1))
                                    Loop
                                    en.Duty.AddDesignCondition(CType(ce.DesignCondition.TPDObject, TPD.DesignConditionLoad))
                            End Select
                        ' A heating coil gets the same group and design-condition handling as the
                        ' cooling coil, using its HeatingGroup.
                        Case tpdxEnums.ComponentType.HeatCoil
                            Dim heCpt = CType(com, compHeatCoil)
                            Dim he = CType(heCpt.TPDObject, TPD.HeatingCoil)
                            If heCpt.HeatingGroup IsNot Nothing
                                he.SetHeatingGroup(heCpt.HeatingGroup.TPDObject)
                            Else
                                he.RemoveHeatingGroup()
                            End If
                            Select Case If(heCpt.DesignCondition Is Nothing, 1,(If(heCpt.DesignCondition.IsMulti, 2, 0)))
                                Case 1
                                    Do While he.Duty.GetDesignConditionCount > 0
                                        he.Duty.RemoveDesignCondition(he.Duty.GetDesignCondition(1))
                                    Loop
                                Case 2
                                    ' Nothing to do...
                                Case Else
                                    Do While he.Duty.GetDesignConditionCount > 0
                                        he.Duty.RemoveDesignCondition(he.Duty.GetDesignCondition(1))
                                    Loop
                                    he.Duty.AddDesignCondition(CType(heCpt.DesignCondition.TPDObject, TPD.DesignConditionLoad))
                            End Select
                        ' Radiator components are cast to compZoneHeating, and that type's Group
                        ' property supplies the heating group.
                        Case tpdxEnums.ComponentType.Radiator
                            Dim zoneCpt = CType(com, compZoneHeating)
                            Dim z = CType(zoneCpt.TPDObject, TPD.Radiator)
                            If zoneCpt.Group IsNot Nothing
                                z.SetHeatingGroup(zoneCpt.Group.TPDObject)
                            Else
                                z.RemoveHeatingGroup()
                            End If
                            Select Case If(zoneCpt.DesignCondition Is Nothing, 1,(If(zoneCpt.DesignCondition.IsMulti, 2, 0)))
                                Case 1
                                    Do While z.Duty.GetDesignConditionCount > 0
                                        z.Duty.RemoveDesignCondition(z.Duty.GetDesignCondition(1))
                                    Loop
                                Case 2
                                    ' Nothing to do...
                                Case Else
                                    Do While z.Duty.GetDesignConditionCount > 0
                                        z.Duty.RemoveDesignCondition(z.Duty.GetDesignCondition(1))
                                    Loop
                                    z.Duty.AddDesignCondition(CType(zoneCpt.DesignCondition.TPDObject, TPD.DesignConditionLoad))
                            End Select
                    End Select
                Next
                    ' After the components, each zone's DHW group is set on its TPD zone object,
                    ' or removed from it when the zone has none.
                    For Each z In Zones
                        Dim zn = z.TPDObject
                        If z.DHWGroup IsNot Nothing
                            zn.SetDHWGroup(z.DHWGroup.TPDObject)
                        Else
                            zn.RemoveDHWGroup()
                        End If
                    Next
            End If
        End If
    End Sub

#End Region 'Properties: Base


#Region " Members "

    Private MembersField As New Collections.ObjectModel.Collection(Of HVACSystemMember)
    Public ReadOnly Property Members As Collections.ObjectModel.Collection(Of HVACSystemMember)
        Get
            Return MembersField
        End Get
    End Property

    ''' <summary>
    ''' The search matches on each member's zone GUID rather than a GUID of the member itself. It
    ''' returns the first match, or Nothing when no member matches.
    ''' </summary>
    Public Function FindMemberByGUID(guid As String) As HVACSystemMember
        Dim res As HVACSystemMember = Nothing
        For Each member In Me.Members
            If member.Zone.GUID = guid Then
                res = member
                Exit For
            End If
        Next
        Return res
    End Function

#End Region

    ''' <summary>
    ''' The back-link is set before the zone is added. Duplicates are not checked, so adding the
    ''' same zone twice lists it twice.
    ''' </summary>
    Public Overridable Sub AddZone(_zone As Zone)
        _zone.System = Me
        Me.Zones.Add(_zone)
    End Sub

    ''' <summary>
    ''' This removes the member whose zone has this GUID, then the zone itself, then clears the
    ''' zone's System link. The first two steps are skipped quietly when there is nothing to remove;
    ''' the last always runs.
    ''' </summary>
    Public Overridable Sub RemoveZone(_zone As Zone)
        Dim mem = FindMemberByGUID(_zone.GUID)
        If mem IsNot Nothing Then
            Members.Remove(mem)
        End If
        If Me.Zones.Contains(_zone) Then
            Me.Zones.Remove(_zone)
        End If
        _zone.System = Nothing
    End Sub

    Public MonthlyAHUHeating As Array = Nothing

    ''' <summary>
    ''' The zones dictionary maps a source zone's GUID to its copy, and it has to hold every zone in
    ''' Zones or the lookup throws. Besides the zone list, only description, multiplicity, name and
    ''' GUID are carried over. Assigning Zones points each copied zone at the clone.
    ''' </summary>
    Public Overridable Function Clone(model As Model, zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim res As New HVACSystem(model)
        res.Description = Me.Description
        res.Multiplicity = Me.Multiplicity
        res.Name = Me.Name
        res.GUID = Me.GUID
        Dim list As New Collections.ObjectModel.Collection(Of Zone)
        For Each z As Zone In Me.Zones
            list.Add(zones(z.GUID))
        Next
        res.Zones = list
        Return res
    End Function
    ''' <summary>
    ''' These base versions log a debug message; the update leaves an empty store in place and the
    ''' apply discards the store.
    ''' </summary>
    Public Overridable Sub UpdatePropertyTransferStore()
        DBGMSG("Debug message: Couldn't update property transfer store")
        Me.PropertyTransferStore = New PropertyTransferStore
    End Sub
    Public Overridable Sub ApplyPropertyTransferStore()
        DBGMSG("Debug message: Couldn't apply property transfer store")
        Me.PropertyTransferStore = Nothing
    End Sub

    Private PropertyTransferStoreField As PropertyTransferStore = Nothing
    <Browsable(False)>
    Public Overridable Property PropertyTransferStore As PropertyTransferStore
        Get
            Return PropertyTransferStoreField
        End Get
        Set(value As PropertyTransferStore)
            PropertyTransferStoreField = value
        End Set
    End Property

    ''' <summary>
    ''' Parent is set before each member initialises, so a member that reads its parent during
    ''' initialisation sees this system.
    ''' </summary>
    Public Overrides Sub InitComponents()
        For Each memb In Me.Members
            memb.Parent = Me
            memb.InitComponents()
        Next
    End Sub

    ''' <summary>
    ''' The init type is forwarded unchanged to each member.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        For Each memb In Me.Members
            memb.InitSpecial(type)
        Next
    End Sub

    Public Overridable Sub RetreieveResults(tpdSystem As TPD.System)

    End Sub

End Class
