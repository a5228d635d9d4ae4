' Represents one building zone with a name, GUID, area, volume and upper and lower limits, linked
' to one HVAC system, any number of zone groups and an optional DHW group. The property grid shows
' it expanded under resource-keyed labels, and ToString supplies the name as its text. Export
' places it in a TPD system and attaches the zone load whose GUID matches. Serialise stores the
' system, group and DHW links through the project's collections. Clone copies the plain values,
' and its two-argument form remaps group links through dictionaries supplied by the caller.
Imports CYDAFEN.HVAC

<ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
<ComponentModel.Editor(GetType(EmptyEditor), GetType(Drawing.Design.UITypeEditor))>
Public Class Zone
    Implements IXmlSerialise

    'Name field
    Private NameField As String = ""

    ''' <summary>
    ''' Gives the zone's name as its text in any list display and, through
    ''' ExpandableObjectConverter, as the collapsed value in the property grid.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Name
    End Function

    Private GUIDField As String = ""

    Private SystemField As HVACSystem = Nothing
    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

    Private ZoneGroupsField As New ObjectModel.Collection(Of ZoneGroup)

    Private DHWGroupField As DHWGroup = Nothing


    ''' <summary>
    ''' Held as Object; the TPDObject getter casts it back to TPD.SystemZone.
    ''' </summary>
    Private TPDObjectField As Object = Nothing

    Private AreaField As Double = 0
    Private VolumeField As Double = 0

    Public Sub New()

    End Sub

    Public Sub New(_name As String, _volume As Double, _area As Double)
        Me.NameField = _name
        Me.VolumeField = _volume
        Me.AreaField = _area
    End Sub

    Private ShowZoneField As Boolean = True

    ''' <summary>
    ''' These defaults apply until the limits are set or loaded from the file.
    ''' </summary>
    Private UpperLimitField As Double = 150
    Private LowerLimitField As Double = -50

    <OurDisplayName("LBL_Name")>
    Public ReadOnly Property Name() As String
        Get
            Return Me.NameField
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public ReadOnly Property Volume() As Double
        Get
            Return Me.VolumeField
        End Get
    End Property

    <OurDisplayName("LBL_Volume")>
    Public ReadOnly Property VolumeConv As String
        Get
            ' Formatted through Converter with fixed arguments, while the raw Volume stays hidden
            ' from the grid.
            Return Converter.GetStringByValue(VolumeField, 82, 0, -1)
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public ReadOnly Property Area() As Double
        Get
            Return Me.AreaField
        End Get
    End Property

    <OurDisplayName("LBL_FloorArea")>
    Public ReadOnly Property AreaConv As String
        Get
            Return Converter.GetStringByValue(AreaField, 81, 0, -1)
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Property UpperLimit() As Double
        Set(ByVal Value As Double)
            Me.UpperLimitField = Value
        End Set
        Get
            Return Me.UpperLimitField
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Property LowerLimit() As Double
        Set(ByVal Value As Double)
            Me.LowerLimitField = Value
        End Set
        Get
            Return Me.LowerLimitField
        End Get
    End Property


    <ComponentModel.Browsable(False)>
    Public Property GUID() As String
        Set(ByVal Value As String)
            Me.GUIDField = Value
        End Set
        Get
            Return Me.GUIDField
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Property Visible() As Boolean
        Set(ByVal Value As Boolean)
            Me.ShowZoneField = Value
        End Set
        Get
            Return Me.ShowZoneField
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Property DHWGroup() As DHWGroup
        Set(ByVal value As DHWGroup)

            DHWGroupField = value

            ' Under UKBRStudio the setter also links the group into the system: the system's
            ' RegsObject must be a BRUKL_System and the group's a BRUKL_DHWCirc, and clearing the
            ' group clears that link. With no System assigned, only the field changes.
            If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                If System IsNot Nothing Then
                    If value IsNot Nothing Then
                        CType(System.RegsObject, BRUKL_System).BRUKL_DHWCirc = CType(value.RegsObject, BRUKL_DHWCirc)
                    Else
                        CType(System.RegsObject, BRUKL_System).BRUKL_DHWCirc = Nothing
                    End If
                End If
            End If

        End Set
        Get
            Return DHWGroupField
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Property System() As HVACSystem
        Set(ByVal value As HVACSystem)
            Me.SystemField = value
        End Set
        Get
            Return Me.SystemField
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public ReadOnly Property ZoneGroups() As ObjectModel.Collection(Of ZoneGroup)
        Get
            Return Me.ZoneGroupsField
        End Get
    End Property

    Public Sub SetName(_name As String)
        Me.NameField = _name
    End Sub

    ''' <summary>
    ''' Visual Basic's implicit conversion turns the text into a Double, so the text must be numeric
    ''' or the conversion throws; SetArea follows the same rule.
    ''' </summary>
    Public Sub SetVolume(_volume As String)
        Me.VolumeField = _volume
    End Sub

    Public Sub SetArea(_area As String)
        Me.AreaField = _area
    End Sub

    <ComponentModel.Browsable(False)> _
    Public Property TPDObject() As TPD.SystemZone
        Set(value As TPD.SystemZone)
            TPDObjectField = value
        End Set
        Get
            Return CType(TPDObjectField, TPD.SystemZone)
        End Get
    End Property


    ''' <summary>
    ''' Construct a copy of this zone. Note that the opposite links to the system and DHWGroup here will *not* be
    ''' reconstructed; that job falls to the project construct function.
    ''' </summary>
    ''' <returns></returns>
    Public Function Clone() As Zone

        ' Copies name, volume, area, GUID, limits and visibility; zone groups, System and
        ' TPDObject start empty, and setting DHWGroup to Nothing with no System changes only the
        ' field.
        Return New Zone(Me.Name, Me.Volume, Me.Area) With {.GUID = Me.GUID, .UpperLimit = Me.UpperLimit, .LowerLimit = Me.LowerLimit, .DHWGroup = Nothing,
                       .ShowZoneField = Me.ShowZoneField}

    End Function

    ''' <summary>
    ''' Each group in ZoneGroups must be a key of groups, or the lookup throws KeyNotFoundException;
    ''' a DHW group missing from grps leaves the copy without one. The copy's System is still
    ''' Nothing when its DHWGroup is set, so the setter's UKBRStudio link is not made.
    ''' </summary>
    Public Function Clone(grps As Dictionary(Of BaseGroup, BaseGroup), groups As Dictionary(Of ZoneGroup, ZoneGroup)) As Zone
        Dim z As Zone = Clone()
        If Me.DHWGroup IsNot Nothing Then
            If grps.ContainsKey(Me.DHWGroup) Then
                z.DHWGroup = CType(grps(Me.DHWGroup), DHWGroup)
            Else
                z.DHWGroup = Nothing
            End If

        End If
        z.System = Nothing

        For Each g As ZoneGroup In ZoneGroups
            z.ZoneGroups.Add(groups(g))
        Next


        Return z

    End Function

    ''' <summary>
    ''' With bAdd, obj must be a TPD.System and a new zone is added to it; otherwise obj must be an
    ''' existing TPD.SystemZone, whose system is found through a late-bound GetSystem call. This
    ''' zone's System must be set, since ExcludeFromExport is read before the DHW group is checked.
    ''' </summary>
    Public Function Export(obj As Object, bAdd As Boolean) As TPD.SystemZone

        Dim tpdZone As TPD.SystemZone
        Dim tpdSystem As TPD.System

        If bAdd Then
            tpdSystem = CType(obj, TPD.System)
            tpdZone = tpdSystem.AddSystemZone()
        Else
            tpdZone = CType(obj, TPD.SystemZone)
            tpdSystem = CObj(tpdZone).GetSystem()
        End If

        ' GetZoneLoad returns Nothing when no load matches this GUID, and that Nothing is passed
        ' on to AddZoneLoad.
        CObj(tpdZone).AddZoneLoad(GetZoneLoad(tpdSystem.GetPlantRoom().GetEnergyCentre()))

        If Not Me.System.ExcludeFromExport AndAlso Me.DHWGroup IsNot Nothing Then
            CObj(tpdZone).SetDHWGroup(Me.DHWGroup.TPDObject)
        End If

        TPDObject = tpdZone

        ' Outside UKBRStudio, flow and fresh-air sizing use fixed numeric enum values, and the
        ' flow rate gets a Nothing design condition first, then every condition of the energy
        ' centre, counted from 1.
        If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            tpdZone.FlowRate.Type = CType(2, TPD.tpdSizedVariable)
            tpdZone.FreshAir.Type = CType(2, TPD.tpdSizedVariable)
            tpdZone.FreshAir.Method = CType(4, TPD.tpdSizeFlowMethod)
            tpdZone.FlowRate.Method = CType(5, TPD.tpdSizeFlowMethod)

            Dim ec As TPD.EnergyCentre = tpdSystem.GetPlantRoom().GetEnergyCentre()
            tpdZone.FlowRate.AddDesignCondition(Nothing)
            For i As Integer = 1 To ec.GetDesignConditionCount()
                tpdZone.FlowRate.AddDesignCondition(ec.GetDesignCondition(i))
            Next
        End If

        Return tpdZone

    End Function

    Public Function GetZoneLoad(ec As TPD.EnergyCentre) As TPD.ZoneLoad
        Dim result As TPD.ZoneLoad = Nothing
        ' Searches the TSD data sets in order from 1 and stops at the first one that has a load
        ' for this GUID; with no sets or no match the result is Nothing.
        For i As Integer = 1 To ec.GetTSDDataCount()
            Dim load As TPD.ZoneLoad = ec.GetTSDData(i).GetZoneLoadForGuid(GUID)
            If load IsNot Nothing Then
                result = load
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Converts air changes per hour into a rate per second, scaled by 1000: volume 100 and 2 ACH
    ''' give 100 × 2 × 1000 / 3600 ≈ 55.6, which is litres per second when Volume is in cubic
    ''' metres.
    ''' </summary>
    Public Function CalcFlowRate(ach As Double) As Double
        Return Volume * ach * 1000 / 3600
    End Function

    ''' <summary>
    ''' SetSystem and SetDHWGroup write the fields directly, bypassing the DHWGroup setter's
    ''' UKBRStudio link, and Serialise passes them as callbacks for links it reads.
    ''' </summary>
    Public Sub SetSystem(y As HVACSystem)
        Me.SystemField = y
    End Sub

    Public Sub SetDHWGroup(y As DHWGroup)
        Me.DHWGroupField = y
    End Sub

    ''' <summary>
    ''' Links to the system, zone groups and DHW group are resolved against TheProject's Systems,
    ''' ZoneGroups and Plantroom.DHWGroups, so those collections must be loaded before a zone is
    ''' read.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise

        node.Serialise("Name", NameField)
        node.Serialise("GUID", GUIDField)
        node.SerialiseIndex(Of HVACSystem)("System", TheProject.Systems, SystemField, AddressOf SetSystem)
        node.SerialiseIndex(Of ZoneGroup)("ZoneGroup", TheProject.ZoneGroups, ZoneGroupsField)
        node.SerialiseIndex(Of DHWGroup)("DHWGroup", TheProject.Plantroom.DHWGroups, DHWGroupField, AddressOf SetDHWGroup)
        node.Serialise("Area", AreaField)
        node.Serialise("Volume", VolumeField)
        node.Serialise("ShowZone", ShowZoneField)
        node.Serialise("UpperLimit", UpperLimitField)
        node.Serialise("LowerLimit", LowerLimitField)

    End Sub


End Class
