' Groups zones into one storey and keeps each zone's Storey link in step with membership. AddZone
' appends a zone and points it at this storey, while RemoveZone drops it and clears that link.
' CalculateLevel sets Level to the mean LowestZ of the zones held, so each zone's LowestZ should
' be set before it is called.
Imports System.Collections.ObjectModel

Public Class clsJ2Storey
    Private NameField As String
    Private FacadeAreaField() As Single
    Private NumGlazingField As Integer
    ''' <summary>
    ''' Only AddZone and RemoveZone also update each zone's Storey link; changing this collection
    ''' directly through Zones leaves those links unchanged.
    ''' </summary>
    Private ZonesField As New Collection(Of clsJ2Zone)
    Private GUIDField As String
    Private LevelField As Single

    Public Property Level As Single
        Get
            Return LevelField
        End Get
        Set(ByVal value As Single)
            LevelField = value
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
    Public ReadOnly Property Zones As Collection(Of clsJ2Zone)
        Get
            Return ZonesField
        End Get
    End Property
    Public Property Name As String
        Get
            Return NameField
        End Get
        Set(ByVal value As String)
            NameField = value
            ' SetNameNoRefresh sets the same field but skips this call.
            RefreshAll()
        End Set
    End Property
    Default Public Property FacadeArea(ByVal Index As Integer) As Single
        Get
            Return FacadeAreaField(Index)
        End Get
        Set(ByVal value As Single)
            FacadeAreaField(Index) = value
        End Set
    End Property
    Public Property NumGlazing
        Get
            Return NumGlazingField
        End Get
        Set(ByVal value)
            NumGlazingField = value
        End Set
    End Property
    Public Sub RemoveZone(ByVal zone As clsJ2Zone)
        On Error GoTo bad
        ' A zone not held here is ignored, so its Storey link is left as it was.
        If Not ZonesField.Contains(zone) Then Exit Sub

        ZonesField.Remove(zone)
        zone.Storey = Nothing
        Exit Sub
bad:
        ErrorAndExit("Failed to remove zone from storey")
    End Sub
    Public Sub AddZone(ByVal zone As clsJ2Zone)
        ' There is no duplicate check: adding the same zone twice stores it twice, and one
        ' RemoveZone call removes only the first copy.
        ZonesField.Add(zone)
        zone.Storey = Me
    End Sub
    Public Sub CalculateLevel()
        Dim TotLow As Single = 0
        Dim NumLow As Integer = 0
        For Each zone In ZonesField
            TotLow += zone.LowestZ
            NumLow += 1
        Next
        ' Example: zones with LowestZ 3.0 and 3.2 give (3.0 + 3.2) / 2 = 3.1. With no zones this
        ' is 0 / 0 in Single arithmetic, which gives NaN rather than raising an error.
        LevelField = TotLow / NumLow
    End Sub
    Public Sub SetNameNoRefresh(ByVal NewName As String)
        'Used when renaming storeys with same names
        NameField = NewName
    End Sub
End Class
