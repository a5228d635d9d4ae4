''' <summary>
''' This class represents a group of includedzones Guids, list of those groups is added in the DaylightModel class
''' </summary>
Public Class IncludeZones
    ''' <summary>
    ''' This object holds one group of the includedzones for one CatObj. This property is created while the <see cref="modWzdGeometry"/>
    ''' Is initziation.
    ''' </summary>
    ''' <returns></returns>
    Public Property includedZonesGuids As List(Of Guid)
End Class
