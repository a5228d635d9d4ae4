' Models an HVAC system that serves a set of zones and holds per-zone members, which each point
' back to it through their Parent. Each zone points back through its System property: AddZone and
' the Zones setter set it, and RemoveZone clears it and also drops the member matched on the
' zone's GUID. InitComponents and InitSpecial push initialisation down from the system to its
' components and members. Export acts only for the IESVE client, writing heating, cooling and DHW
' group links and coil design conditions onto the TPD objects. Serialise writes the system's own
' fields after the base fields.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Public Class HVACSystem
    Inherits HVACBase

    Private NameField As String = ""
    Private DescriptionField As String = ""
    Private MultiplicityField As Integer = 0
    ''' <summary>
    ''' The constructor creates this only when the launch client is UKBRStudio. For any other client
    ''' it stays Nothing until RegsObject is set or the value is read by Serialise.
    ''' </summary>
    Private RegulationObjectField As RegulationObject = Nothing
    Private MembersField As New Collection(Of HVACSystemMember)
    Protected ZonesField As New Collection(Of Zone)
    Private PropertyTransferStoreField As PropertyTransferStore = Nothing

    Public Sub New()
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            RegulationObjectField = New BRUKL_System
        End If
        PropertyTransferStore = New PropertyTransferStore
    End Sub

    <OurCategory("LBL_System")>
    <OurDisplayName("LBL_Name")>
    Public Overrides Property Name() As String
        Get
            Return NameField
        End Get
        Set(ByVal value As String)
            NameField = value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <OurDisplayName("LBL_Description")>
    Property Description() As String
        Get
            Return DescriptionField
        End Get
        Set(ByVal value As String)
            DescriptionField = value
        End Set
    End Property

    ''' <summary>
    ''' Subclasses override this to report their own system kind; the plain class always reports
    ''' unassigned.
    ''' </summary>
    <OurCategory("LBL_System")>
    <Browsable(False)>
    Overridable ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysUnassigned
        End Get
    End Property

    <Browsable(False)>
    <OurCategory("LBL_System")>
    <OurDisplayName("LBL_Multiplicity")>
    Public Property Multiplicity As Integer
        Get
            Return MultiplicityField
        End Get
        Set(ByVal value As Integer)
            MultiplicityField = value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overridable Property Zones() As Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal value As Collection(Of Zone))
            ' Every zone in the new collection gets this system as its System, so assigning a
            ' collection is how Clone binds zones to the copy. A zone listed twice is simply set
            ' twice.
            ZonesField = value
            For Each z As Zone In ZonesField
                z.System = Me
            Next
        End Set
    End Property

    <Browsable(False)>
    Public Overridable Property PropertyTransferStore() As PropertyTransferStore
        Get
            Return PropertyTransferStoreField
        End Get
        Set(ByVal value As PropertyTransferStore)
            PropertyTransferStoreField = value
        End Set
    End Property

    Public ReadOnly Property Members() As Collection(Of HVACSystemMember)
        Get
            Return MembersField
        End Get
    End Property

    ''' <summary>
    ''' Linear search that returns the first member whose zone GUID equals the argument, or Nothing
    ''' when none matches or Members is empty. Each member's Zone is dereferenced, so every member
    ''' needs a zone before this is called.
    ''' </summary>
    Public Function FindMemberByGUID(ByVal zoneGuid As String) As HVACSystemMember
        Dim retVal As HVACSystemMember = Nothing

        For Each itm As HVACSystemMember In Members
            If itm.Zone.GUID = zoneGuid Then
                retVal = itm
                Exit For
            End If
        Next

        Return retVal
    End Function

    ''' <summary>
    ''' The back-reference is set before the zone is added. There is no duplicate check, so adding
    ''' the same zone twice lists it twice.
    ''' </summary>
    Overridable Sub AddZone(ByVal _zone As Zone)
        _zone.System = Me
        Zones.Add(_zone)
    End Sub

    ''' <summary>
    ''' The member is found by the zone's GUID before anything is removed, so the zone's member and
    ''' its entry in Zones go together. A zone that is not in this system only has its System
    ''' cleared.
    ''' </summary>
    Overridable Sub RemoveZone(ByVal _zone As Zone)
        Dim shr As HVACSystemMember = FindMemberByGUID(_zone.GUID)

        If shr IsNot Nothing Then
            Members.Remove(shr)
        End If

        If Zones.Contains(_zone) Then
            Zones.Remove(_zone)
        End If

        _zone.System = Nothing
    End Sub

    Overridable Sub Export(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        'export demand variables
        If LaunchClient = tpdxEnums.LaunchClientType.IESVE Then
            ' Zones.Count converts to Boolean, so any non-zero count enters the block and an empty
            ' system leaves the TPD objects untouched.
            If Zones.Count Then 'IES seems to assign demands regardless of whether zones are assigned

                ' Each coil or radiator mirrors its group onto the TPD object: a set group is
                ' linked and a missing one is removed, so no link from an earlier export remains.
                For Each comp As compBase In Components
                    Select Case comp.ComponentType
                        Case tpdxEnums.ComponentType.CoolCoil
                            Dim cc As compCoolCoil = comp
                            Dim cce As TPD.CoolingCoil = cc.TPDObject
                            If cc.CoolGroup IsNot Nothing Then
                                 cce.SetCoolingGroup(cc.CoolGroup.TPDObject)
                            Else
                                cce.RemoveCoolingGroup()
                            End If

                            ' Select Case True takes the first Case expression that is True, in
                            ' order. No design condition clears the duty's list, a multi condition
                            ' leaves the duty as it is, and a single condition replaces the list
                            ' with that one. Because the Nothing test comes first, IsMulti is
                            ' never read on a missing condition.
                            Const PATH_CPLANT As Boolean = True
                            Select Case PATH_CPLANT
                                Case cc.DesignCondition Is Nothing
                                    ' Removes the condition at index 1 until the count reaches
                                    ' zero; with three conditions attached the loop runs three
                                    ' times and leaves the duty empty.
                                    Do While cce.Duty.GetDesignConditionCount() > 0
                                        cce.Duty.RemoveDesignCondition(cce.Duty.GetDesignCondition(1))
                                    Loop

                                Case cc.DesignCondition.IsMulti
                                    'do not assign duty - not resolved yet
                                Case Else
                                    Do While cce.Duty.GetDesignConditionCount() > 0
                                        cce.Duty.RemoveDesignCondition(cce.Duty.GetDesignCondition(1))
                                    Loop
                                    ' Clearing first means the duty ends with exactly one design
                                    ' condition, even when that same condition was already
                                    ' attached.
                                    cce.Duty.AddDesignCondition(cc.DesignCondition.TPDObject)
                            End Select
                        Case tpdxEnums.ComponentType.HeatCoil
                            Dim hc As compHeatCoil = comp
                            Dim hce As TPD.HeatingCoil = hc.TPDObject
                            If hc.HeatingGroup IsNot Nothing Then
                                hce.SetHeatingGroup(hc.HeatingGroup.TPDObject)
                            Else
                                hce.RemoveHeatingGroup()
                            End If
                            ' Same three-way rule as the cooling coil, applied to the heating
                            ' coil's duty.
                            Const PATH_CPLANT As Boolean = True
                            Select Case PATH_CPLANT
                                Case hc.DesignCondition Is Nothing
                                    Do While hce.Duty.GetDesignConditionCount() > 0
                                        hce.Duty.RemoveDesignCondition(hce.Duty.GetDesignCondition(1))
                                    Loop

                                Case hc.DesignCondition.IsMulti
                                    'do not assign duty - not resolved yet
                                Case Else
                                    Do While hce.Duty.GetDesignConditionCount() > 0
                                        hce.Duty.RemoveDesignCondition(hce.Duty.GetDesignCondition(1))
                                    Loop
                                    hce.Duty.AddDesignCondition(hc.DesignCondition.TPDObject)
                            End Select

                        ' Radiators are handled as compZoneHeating and take their link from that
                        ' type's Group rather than a HeatingGroup property.
                        Case tpdxEnums.ComponentType.Radiator
                            Dim zh As compZoneHeating = comp
                            Dim rad As TPD.Radiator = zh.TPDObject
                            If zh.Group IsNot Nothing Then
                                rad.SetHeatingGroup(zh.Group.TPDObject)
                            Else
                                rad.RemoveHeatingGroup()
                            End If

                            Const PATH_CPLANT As Boolean = True
                            Select Case PATH_CPLANT
                                Case zh.DesignCondition Is Nothing
                                    Do While rad.Duty.GetDesignConditionCount() > 0
                                        rad.Duty.RemoveDesignCondition(rad.Duty.GetDesignCondition(1))
                                    Loop

                                Case zh.DesignCondition.IsMulti
                                    'do not assign duty - not resolved yet
                                Case Else
                                    Do While rad.Duty.GetDesignConditionCount() > 0
                                        rad.Duty.RemoveDesignCondition(rad.Duty.GetDesignCondition(1))
                                    Loop
                                    rad.Duty.AddDesignCondition(zh.DesignCondition.TPDObject)
                            End Select
                    End Select
                Next

                ' DHW groups are set per zone on each zone's TPD SystemZone: linked when present
                ' and removed otherwise.
                For Each sz As Zone In Zones
                    Dim z As TPD.SystemZone = sz.TPDObject
                    If sz.DHWGroup IsNot Nothing Then
                        z.SetDHWGroup(sz.DHWGroup.TPDObject)
                    Else
                        z.RemoveDHWGroup()
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a new plain HVACSystem with the same name, description, multiplicity and GUID. Each
    ''' zone is replaced by its counterpart from zoneLookup, keyed on GUID, and assigning them
    ''' through Zones makes each counterpart point at the clone. A GUID missing from zoneLookup
    ''' makes Item throw KeyNotFoundException.
    ''' </summary>
    Overridable Function Clone(ByVal zoneLookup As Dictionary(Of String, Zone),
                     ByVal grps As Dictionary(Of BaseGroup, BaseGroup),
                     ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim retVal As New HVACSystem

        retVal.Description = Description
        retVal.Multiplicity = Multiplicity
        retVal.Name = Name
        retVal.GUID = GUID

        Dim z As New Collection(Of Zone)
        For Each itm As Zone In Me.Zones
            z.Add(zoneLookup.Item(itm.GUID))
        Next
        retVal.Zones = z

        Return retVal
    End Function

    ''' <summary>
    ''' Replaces any existing store with an empty one; ApplyPropertyTransferStore sets the property
    ''' back to Nothing.
    ''' </summary>
    Overridable Sub UpdatePropertyTransferStore()
        PropertyTransferStore = New PropertyTransferStore
    End Sub

    Overridable Sub ApplyPropertyTransferStore()
        PropertyTransferStore = Nothing
    End Sub

    Overrides Property RegsObject As RegulationObject
        Get
            Return RegulationObjectField
        End Get
        Set(ByVal value As RegulationObject)
            RegulationObjectField = value
        End Set
    End Property

    ''' <summary>
    ''' Repeats the base loop over Components, then sets every member's Parent to this system before
    ''' that member initialises its own components.
    ''' </summary>
    Overrides Sub InitComponents()
        For Each itm As compBase In Components
            itm.ParentObject = Me
        Next
        For Each shr As HVACSystemMember In Members
            shr.Parent = Me
            shr.InitComponents()
        Next
    End Sub

    ''' <summary>
    ''' Forwards the request to each member; the system itself does nothing extra.
    ''' </summary>
    Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        For Each sys As HVACSystemMember In Members
            sys.InitSpecial(type)
        Next
    End Sub

    Overrides Sub Serialise(node As XmlWrapper)
        ' The store is cleared on both read and write passes, so afterwards the system has none
        ' until UpdatePropertyTransferStore or the setter supplies one.
        PropertyTransferStoreField = Nothing 'not serialisable at parent level!
        MyBase.Serialise(node)
        node.Serialise("Name", NameField)
        node.Serialise("Description", DescriptionField)
        node.Serialise("Multiplicity", MultiplicityField)
        node.SerialiseGeneric(Of RegulationObject)("RegulationObject", RegulationObjectField)
        node.SerialiseGeneric(Of HVACSystemMember)("Member", MembersField)
        ' Zones are serialised against TheProject.Zones, which ties the stored list to entries of
        ' the project's zone collection.
        node.SerialiseIndex(Of Zone)("Zone", TheProject.Zones, ZonesField)
    End Sub
End Class
