' clsTBDZone holds one named zone: a GUID, a used flag, optional links to a dwelling and a storey,
' a collection of clsTBDZG groups and a lowest Z value. The constructor creates the empty group
' collection and sets the LowestZ starting value. Every other member is a plain accessor over its
' own field.
Imports System.Collections.ObjectModel

Public Class clsTBDZone
    Private NameField As String
    Private GUIDField As String
    Private IsUsedField As Boolean
    ''' <summary>
    ''' Dwelling and Storey both start as Nothing, so callers must check them before use until they
    ''' are assigned.
    ''' </summary>
    Private DwellingField As clsSurveyDwelling = Nothing
    Private ZoneGroupsField As Collection(Of clsTBDZG)

    Private StoreyField As clsSurveyStorey
    Private LowestZField As Single
    Public Sub New()
        ZoneGroupsField = New Collection(Of clsTBDZG)
        StoreyField = Nothing
        ' LowestZ starts at 99999.0, and only the LowestZ setter changes it. A reading of 99999
        ' usually means no lower value has been assigned yet, so any real Z below it replaces it
        ' when a minimum is taken.
        LowestZField = 99999.0
    End Sub
    Public Property LowestZ As Single
        Get
            Return LowestZField
        End Get
        Set(value As Single)
            Me.LowestZField = value
        End Set
    End Property

    Public Property Storey As clsSurveyStorey
        Get
            Return StoreyField
        End Get
        Set(value As clsSurveyStorey)
            Me.StoreyField = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only only in the sense that the collection reference cannot be replaced. Callers add
    ''' and remove groups through the returned instance, which is never Nothing after construction.
    ''' </summary>
    Public ReadOnly Property ZoneGroups As Collection(Of clsTBDZG)
        Get
            Return Me.ZoneGroupsField
        End Get
    End Property

    Public Property Name() As String
        Get
            Return Me.NameField
        End Get
        Set(ByVal value As String)
            Me.NameField = value
        End Set
    End Property
    Public Property GUID() As String
        Get
            Return Me.GUIDField
        End Get
        Set(ByVal value As String)
            Me.GUIDField = value
        End Set
    End Property
    Public Property IsUsed() As Boolean
        Get
            Return Me.IsUsedField
        End Get
        Set(ByVal value As Boolean)
            Me.IsUsedField = value
        End Set
    End Property

    Public Property Dwelling As clsSurveyDwelling
        Get
            Return Me.DwellingField
        End Get
        Set(ByVal value As clsSurveyDwelling)
            Me.DwellingField = value
        End Set
    End Property


End Class
