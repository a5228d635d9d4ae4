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
        Dim z As New zone() With {.number = zonesField.Count + 1}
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

    <DataMember> Public Property GUID As String = ""
    <DataMember> Public Property path3DFile As String = ""
    <DataMember> Public Property description As String = ""
    <DataMember> Public Property latitude As Single
    <DataMember> Public Property longitude As Single
    <DataMember> Public Property timeZone As Single
    <DataMember> Public Property northAngle As Single
    <DataMember> Public Property maxBuildingAltitude As Single
    <DataMember> Private elementsField As New List(Of buildingElement)
    <DataMember> Private constructionsField As New List(Of Construction)
    <DataMember> Private zoneGroupsField As New List(Of ZoneGroup)
    <DataMember> Private weatherYearsField As New List(Of WeatherYear)
    <DataMember> Private apertureTypesField As New List(Of ApertureType)
    <DataMember> Private daysShadesField As New List(Of DaysShade)
    <DataMember> Private calendarField As New Calendar()

    Public Function AddBuildingElement() As buildingElement
        Dim be As New buildingElement()
        elementsField.Add(be)
        Return be
    End Function

    Public Function GetBuildingElement(index As Integer) As buildingElement
        If index < 0 OrElse index >= elementsField.Count Then Return Nothing
        Return elementsField(index)
    End Function

    Public Function GetBuildingElementByName(beName As String) As buildingElement
        Return elementsField.FirstOrDefault(Function(be) be.name = beName)
    End Function

    ''' <summary>Adds a new empty construction (source is not copied by this stand-in; callers pass Nothing).</summary>
    Public Function AddConstruction(source As Construction) As Construction
        Dim c As New Construction()
        constructionsField.Add(c)
        Return c
    End Function

    Public Function GetConstruction(index As Integer) As Construction
        If index < 0 OrElse index >= constructionsField.Count Then Return Nothing
        Return constructionsField(index)
    End Function

    Public Function GetConstructionByName(cName As String) As Construction
        Return constructionsField.FirstOrDefault(Function(c) c.name = cName)
    End Function

    Public Function GetZoneByName(zName As String) As zone
        Return zonesField.FirstOrDefault(Function(z) z.name = zName)
    End Function

    Public Function AddZoneGroup() As ZoneGroup
        Dim g As New ZoneGroup()
        zoneGroupsField.Add(g)
        Return g
    End Function

    Public Function GetZoneGroup(index As Integer) As ZoneGroup
        If index < 0 OrElse index >= zoneGroupsField.Count Then Return Nothing
        Return zoneGroupsField(index)
    End Function

    Public Function GetCalendar() As Calendar
        Return calendarField
    End Function

    ''' <summary>Gives the building a new, empty weather year in place of any it had.</summary>
    Public Function AddWeatherYear() As WeatherYear
        Dim w As New WeatherYear()
        weatherYearsField.Clear()
        weatherYearsField.Add(w)
        Return w
    End Function

    ''' <summary>The first weather year; Nothing when there is none.</summary>
    Public Function GetWeatherYear() As WeatherYear
        Return weatherYearsField.FirstOrDefault()
    End Function

    ''' <summary>Adds a new aperture type (source is not copied by this stand-in; callers pass Nothing).</summary>
    Public Function AddApertureType(source As ApertureType) As ApertureType
        Dim a As New ApertureType()
        apertureTypesField.Add(a)
        Return a
    End Function

    Public Function GetApertureType(index As Integer) As ApertureType
        If index < 0 OrElse index >= apertureTypesField.Count Then Return Nothing
        Return apertureTypesField(index)
    End Function

    Public Function AddDaysShade() As DaysShade
        Dim d As New DaysShade()
        daysShadesField.Add(d)
        Return d
    End Function
End Class
