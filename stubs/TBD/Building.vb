' Stand-in for the host's TBD type library: the building of a document (internal conditions, zones, schedules).
<DataContract(IsReference:=True)>
Public Class Building
    <DataMember> Private nameField As String = ""
    <DataMember> Private icsField As New List(Of InternalCondition)
    <DataMember> Private zonesField As New List(Of zone)
    <DataMember> Private schedulesField As New List(Of schedule)

    Public Property name As String
        Get
            Return nameField
        End Get
        Set(value As String)
            nameField = value
        End Set
    End Property

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetIC(index As Integer) As InternalCondition
        If index < 0 OrElse index >= icsField.Count Then Return Nothing
        Return icsField(index)
    End Function

    Public Function GetICByName(icName As String) As InternalCondition
        Return icsField.FirstOrDefault(Function(ic) ic.name = icName)
    End Function

    ''' <summary>Adds a new internal condition, a copy of source when one is given.</summary>
    Public Function AddIC(source As InternalCondition) As InternalCondition
        Dim ic As InternalCondition = If(source Is Nothing, New InternalCondition(), source.Copy())
        icsField.Add(ic)
        Return ic
    End Function

    Public Function GetZone(index As Integer) As zone
        If index < 0 OrElse index >= zonesField.Count Then Return Nothing
        Return zonesField(index)
    End Function

    Public Function AddZone() As zone
        Dim z As New zone()
        zonesField.Add(z)
        Return z
    End Function

    Public Function FindZoneNoCreate(zoneGuid As String) As zone
        Return zonesField.FirstOrDefault(Function(z) String.Equals(z.GUID, zoneGuid, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function AddSchedule() As schedule
        Dim s As New schedule()
        schedulesField.Add(s)
        Return s
    End Function

    Public Function GetSchedule(index As Integer) As schedule
        If index < 0 OrElse index >= schedulesField.Count Then Return Nothing
        Return schedulesField(index)
    End Function

    Public Function FindZone(zoneGuid As String) As zone
        Return FindZoneNoCreate(zoneGuid)
    End Function
    <DataMember> Private calendarField As New Calendar()
    Public Function GetCalendar() As Calendar
        Return calendarField
    End Function
    <DataMember> Private zoneGroupsField As New List(Of ZoneGroup)
    Public Function GetZoneGroup(index As Integer) As ZoneGroup
        If index < 0 OrElse index >= zoneGroupsField.Count Then Return Nothing
        Return zoneGroupsField(index)
    End Function
    Public Function AddZoneGroup() As ZoneGroup
        Dim g As New ZoneGroup()
        zoneGroupsField.Add(g)
        Return g
    End Function
End Class
