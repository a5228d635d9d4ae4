' Holds a zone group's name, system flag, GUID string and link to an HVACSystem, exposed to COM
' under fixed class, interface and events IDs. Serialise writes the three plain fields, then
' records the system link against the project's Systems list, passing SetSys so the wrapper can
' assign the link.
Imports System.Resources

<ComClass(ZoneGroup.ClassId, ZoneGroup.InterfaceId, ZoneGroup.EventsId)>
Public Class ZoneGroup
    Implements IXmlSerialise

    ''' <summary>
    ''' Name of ZoneGroup
    ''' </summary>
    Private NameField As String = ""

    ''' <summary>
    ''' Is this the special System ZoneGroup?
    ''' </summary>
    Private IsSystemField As Boolean = False
    ''' <summary>
    ''' Reference GUID
    ''' </summary>
    Private GUIDField As String = ""
    ''' <summary>
    ''' Reference to assigned HVACsystem
    ''' </summary>
    Private sysField As HVACSystem = Nothing
    ''' <summary>
    ''' used only to get text for New ZoneGroup
    ''' </summary>
    Dim rm As ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' A new group takes its name from the "LBL_NewZoneGroup" resource; GUID stays empty and
    ''' IsSystem stays False.
    ''' </summary>
    Public Sub New()
        NameField = rm.GetString("LBL_NewZoneGroup")
    End Sub

    ''' <summary>
    ''' This is the only way to set IsSystem, since its property is read-only.
    ''' </summary>
    Public Sub New(nm As String, isSys As Boolean, _guid As String)
        NameField = nm
        IsSystemField = isSys
        GUIDField = _guid
    End Sub


    Public Const ClassId As String = "89eba4c9-aa64-4e28-a1aa-9d38ddc5b273"
    Public Const InterfaceId As String = "f5cf11c3-0102-4b9e-bcab-638b14bfb4ce"
    Public Const EventsId As String = "4ab85090-1b88-4f2e-ac9b-4f715b4c2c9c"


#Region "Interface"
    Public Property Name As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property

    Public Property GUID As String
        Get
            Return GUIDField
        End Get
        Set(value As String)
            GUIDField = value
        End Set
    End Property

    Public Property System As HVACSystem
        Get
            Return sysField
        End Get
        Set(value As HVACSystem)
            sysField = value
        End Set
    End Property

    Public ReadOnly Property IsSystem As Boolean
        Get
            Return IsSystemField
        End Get
    End Property
    ''' <summary>
    ''' Only Name is copied; the copy has an empty GUID, IsSystem False and no system.
    ''' </summary>
    Public Function Clone() As ZoneGroup
        Dim _zg = New ZoneGroup()
        _zg.Name = Name
        Return _zg
    End Function

    ''' <summary>
    ''' Does the same as the System setter, but as a Sub its address can be passed as a delegate in
    ''' Serialise.
    ''' </summary>
    Public Sub SetSys(y As HVACSystem)
        sysField = y
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("IsSystem", IsSystemField)
        node.Serialise("GUID", GUIDField)
        node.SerialiseIndex("sys", tpdxGlobals.TheProject.Systems, sysField, AddressOf SetSys)
    End Sub

#End Region
End Class
