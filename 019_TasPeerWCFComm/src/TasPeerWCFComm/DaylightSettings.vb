' Carries the daylight calculation inputs as a data contract. Defaults come from property
' initialisers, and there is a copy constructor and a bulk setter. The copy constructor duplicates
' all twelve members. SetDaylightSettings replaces ten of them and leaves SkyType and
' bBuildingGridAngle as they were.
Imports System.Runtime.Serialization

Namespace TasPeerWCFComm
''' <summary>
''' The daylight calculation settings a work item carries to the worker: time, sky and grid.
''' </summary>
<DataContract>
Public Class DaylightSettings
    ''' <summary>
    ''' These initialisers run only through a constructor. DataContractSerializer builds instances
    ''' without one, so a member missing from an incoming message arrives as its type's default (0
    ''' or False), not the value written here.
    ''' </summary>
    <DataMember> Public Property iYearDay As Integer = 1
    <DataMember> Public Property iHour As Integer = 12
    <DataMember> Public Property iMinutes As Integer = 0
    <DataMember> Public Property SkyCloudiness As TAS3D.DaylightSkyCloudiness = TAS3D.DaylightSkyCloudiness.CLOUDY
    <DataMember> Public Property SkyAndSun As TAS3D.DaylightSunSky = TAS3D.DaylightSunSky.t3dSkyOnly
    <DataMember> Public Property SkyType As TAS3D.DaylightSkyType = TAS3D.DaylightSkyType.psCIE
    <DataMember> Public Property Accuracy As TAS3D.DaylightAccuracyType = TAS3D.DaylightAccuracyType.daDaylightFactors
    <DataMember> Public Property fGridSize As Single = 0.5
    <DataMember> Public Property fGridMargin As Single = 0.5
    <DataMember> Public Property fGridHeight As Single = 0.85
    <DataMember> Public Property bBuildingGridAngle As Boolean = False
    <DataMember> Public Property bOmitExternalSurfaces As Boolean = False

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Every data member must be copied here; a member added to the class but not to this list
    ''' falls back to its initialiser value in copies. A Nothing source throws.
    ''' </summary>
    Public Sub New(ByVal source As DaylightSettings)
        iYearDay = source.iYearDay
        iHour = source.iHour
        iMinutes = source.iMinutes
        SkyCloudiness = source.SkyCloudiness
        SkyAndSun = source.SkyAndSun
        SkyType = source.SkyType
        Accuracy = source.Accuracy
        fGridSize = source.fGridSize
        fGridMargin = source.fGridMargin
        fGridHeight = source.fGridHeight
        bBuildingGridAngle = source.bBuildingGridAngle
        bOmitExternalSurfaces = source.bOmitExternalSurfaces
    End Sub

    ''' <summary>
    ''' The grid arguments come in the order height, margin, size, the reverse of the property
    ''' order, so positional callers must follow this list.
    ''' </summary>
    Public Sub SetDaylightSettings(ByVal yearDay As Integer, ByVal hour As Integer,
                                   ByVal skyCloud As TAS3D.DaylightSkyCloudiness,
                                   ByVal skySun As TAS3D.DaylightSunSky, ByVal acc As TAS3D.DaylightAccuracyType,
                                   ByVal gridHeight As Single, ByVal gridMargin As Single, ByVal gridSize As Single,
                                   ByVal omitExternalSurf As Boolean)
        iYearDay = yearDay
        iHour = hour
        ' Minutes are always reset, so the time falls on a whole hour: yearDay 172 with hour 14
        ' gives day 172 at 14:00.
        iMinutes = 0
        SkyCloudiness = skyCloud
        SkyAndSun = skySun
        Accuracy = acc
        fGridHeight = gridHeight
        fGridMargin = gridMargin
        fGridSize = gridSize
        bOmitExternalSurfaces = omitExternalSurf
    End Sub
End Class
End Namespace
