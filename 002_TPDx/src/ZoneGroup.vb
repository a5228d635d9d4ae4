''' <summary>
''' Names a group of zones that can be flagged as a system group and linked to an HVACSystem, and is
''' exposed to COM under the class, interface and events IDs it declares. Serialise stores the
''' system link through SerialiseIndex against the owning Model's Systems.
''' </summary>
<ComClass(ZoneGroup.ClassId, ZoneGroup.InterfaceId, ZoneGroup.EventsId)>
Public Class ZoneGroup
    Implements IXmlSerialise
    Public Const ClassId As String = "89eba4c9-aa64-4e28-a1aa-9d38ddc5b273"
    Private ProjectField As Model
    Private NameField As String = ""
    Private IsSystemField As Boolean = False
    Private GUIDField As String = ""
    Private sysField As HVACSystem = Nothing

    Public Sub New(proj As Model)
        ProjectField = proj
        ' A new group starts with the localised default name from RM, with IsSystem False and an
        ' empty GUID.
        NameField = RM.GetString("LBL_NewZoneGroup")
    End Sub

    Public Sub New(proj As Model, nm As String, isSys As Boolean, _guid As String)
        ProjectField = proj
        NameField = nm
        IsSystemField = isSys
        GUIDField = _guid
    End Sub

    Public Property Name As String
        Get
            Return NameField
        End Get
        Set(ByVal value As String)
            NameField = value
        End Set

    End Property

    Property GUID As String
        Get
            Return GUIDField
        End Get
        Set(ByVal value As String)
            GUIDField = value
        End Set
    End Property

    Property System As HVACSystem
        Get
            Return sysField
        End Get
        Set(ByVal value As HVACSystem)
            sysField = value
        End Set
    End Property

    Public ReadOnly Property IsSystem As Boolean
        Get
            Return IsSystemField
        End Get
    End Property

    ''' <summary>
    ''' Only the name is copied, so the clone has IsSystem False, an empty GUID and no System, just
    ''' as the default constructor leaves them.
    ''' </summary>
    Public Function Clone(proj As Model) As ZoneGroup

        Dim y As New ZoneGroup(proj)
        y.Name = Name
        Return y
    End Function

    ''' <summary>
    ''' Sets the field directly and is passed to SerialiseIndex as the setter for the sys link.
    ''' </summary>
    Public Sub SetSys(y As HVACSystem)
        sysField = y
    End Sub

    Public Overloads Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("IsSystem", IsSystemField)
        node.Serialise("GUID", GUIDField)
        node.SerialiseIndex(Of HVACSystem)("sys", ProjectField.Systems, sysField, AddressOf SetSys)
    End Sub

    Public Const InterfaceId As String = "f5cf11c3-0102-4b9e-bcab-638b14bfb4ce"
    Public Const EventsId As String = "4ab85090-1b88-4f2e-ac9b-4f715b4c2c9c"


End Class
