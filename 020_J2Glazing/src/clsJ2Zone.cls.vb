' Holds one zone's data: its name, lowest height, internal wall area, exposed area per direction
' and glazing elements, plus a link to the storey that contains it. clsJ2Storey.AddZone and
' RemoveZone set and clear that link, and LowestZ feeds that storey's CalculateLevel average.
Imports System.Collections.ObjectModel

Public Class clsJ2Zone
    Private NameField As String
    Private GUIDField As String
    ''' <summary>
    ''' The upper bound of 7 gives eight entries at indices 0 to 7; ExposedArea throws for any other
    ''' index.
    ''' </summary>
    Private ExposedAreaField(7) As Single        'Total areas for zone exposed to each main compass direction
    Private GlazingElementsField As New Collection(Of clsJ2Element)
    Private StoreyField As clsJ2Storey
    Private LowestZField As Single
    Private InternalWallAreaField As Single

    Public Property InternalWallArea As Single
        Get
            Return InternalWallAreaField
        End Get
        Set(ByVal value As Single)
            InternalWallAreaField = value
        End Set
    End Property
    Public Property LowestZ As Single
        Get
            Return LowestZField
        End Get
        Set(ByVal value As Single)
            LowestZField = value
        End Set
    End Property
    ''' <summary>
    ''' Setting this alone does not add the zone to the storey's Zones collection or remove it; the
    ''' storey's AddZone and RemoveZone keep both sides in step.
    ''' </summary>
    Public Property Storey As clsJ2Storey
        Get
            Return StoreyField
        End Get
        Set(ByVal value As clsJ2Storey)
            StoreyField = value
        End Set
    End Property
    Public Property Name As String
        Get
            Return NameField
        End Get
        Set(ByVal value As String)
            NameField = value
        End Set
    End Property
    Public Property GUID As String
        Get
            Return GUIDField
        End Get
        Set(ByVal value As String)
            GUIDField = value
        End Set
    End Property
    Default Public Property ExposedArea(ByVal Index As Integer) As Single
        Get
            Return ExposedAreaField(Index)
        End Get
        Set(ByVal value As Single)
            ExposedAreaField(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' Only the reference is read-only; callers can still add elements to the returned collection,
    ''' remove them or clear it.
    ''' </summary>
    Public ReadOnly Property GlazingElements As Collection(Of clsJ2Element)
        Get
            Return GlazingElementsField
        End Get
    End Property
End Class
