' Adapts NPOData model objects for display in a tree control and in combo lists.
' BuildingElementNode groups building elements and reports type text taken from its first element,
' ZoneTypeNode wraps one zone and turns its enum values into text through Zone's shared
' converters, and ComboItem pairs an integer value with a display name.
Imports System.Collections.ObjectModel
Imports NPOData

Friend Class BuildingElementNode
    Inherits EDSL.Controls.Tree.Node
    Public Property BuildingElements As Collection(Of BuildingElement) = New Collection(Of BuildingElement)

    Public ReadOnly Property Type As String
        Get
            Dim _type As String = ""
            ' An empty collection yields an empty string; only element 0 is read, so the elements
            ' are taken to share one type.
            If BuildingElements.Count > 0 Then
                _type = NPOData.Functions.BEComponentTypeToText(BuildingElements(0).ComponentType)
            End If
            Return _type
        End Get
    End Property

    Public ReadOnly Property TasBEType As String
        Get
            Dim _type As String = ""
            If BuildingElements.Count > 0 Then
                _type = BuildingElements(0).TasBETypeString
            End If
            Return _type
        End Get
    End Property

End Class

Friend Class ZoneTypeNode
    Inherits EDSL.Controls.Tree.Node
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(_zone As Zone)
        MyBase.New()
        Me.Zone = _zone
        Text = _zone.Name
        ' Tag holds the same zone object as the Zone property.
        MyBase.Tag = _zone
    End Sub
    Public Property Zone As Zone
    Public ReadOnly Property SpaceType As String
        Get
            ' _Zone is the Zone property's backing field, so Zone must be set first, which the
            ' parameterless constructor does not do.
            Return NPOData.Zone.SpaceTypeToString(_Zone.SpaceType)
        End Get
    End Property

    Public ReadOnly Property ZoneCategory As String
        Get
            Return NPOData.Zone.ZoneCategoryToString(_Zone.ZoneCategory)
        End Get
    End Property

    Public ReadOnly Property BuildingAreaType As String
        Get
            Return NPOData.Zone.BuildingAreaTypeToString(_Zone.BuildingAreaType)
        End Get
    End Property
End Class


Friend Class ComboItem
    Private NameField As String
    Private EnumValueField As Integer

    Sub New(EnumValue As Integer, Name As String)
        NameField = Name
        EnumValueField = EnumValue
    End Sub
    ReadOnly Property EnumValue As Integer
        Get
            Return EnumValueField
        End Get
    End Property
    ''' <summary>
    ''' Returning the name makes list controls display it, while EnumValue carries the underlying
    ''' value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return NameField
    End Function
End Class
