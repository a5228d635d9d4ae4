' Describes one building element with its area, U-value, types and surfaces; a surface can be
' fetched by GUID through the default indexer.
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.Xml.Serialization

Public Class BuildingElement
    Public Property Name As String
    Public Property Description As String
    Public Property bRemove As Boolean
    Public Property GUID As String
    Public Property Area As Double
    Public Property UValue As Double
    Public Property BEType As Type
    Public Property ComponentType As ComponentType

    Public ReadOnly Property Surfaces As New Collection(Of Surface)

    Public Function TasBETypeString() As String
        Return Functions.TasBETypeToText(TasBETypeField)
    End Function

    Private TasBETypeField As TBD.BuildingElementType
    ''' <summary>
    ''' Write-only; the stored value is read back only as text, through TasBETypeString.
    ''' </summary>
    Public WriteOnly Property TasBEType As TBD.BuildingElementType
        Set(value As TBD.BuildingElementType)
            TasBETypeField = value
        End Set
    End Property

    Default Public ReadOnly Property SurfaceByGUID(GUID As String) As Surface
        Get
            ' Rebuilt on each call; duplicate or Nothing surface GUIDs make ToDictionary throw.
            Dim SDic = Surfaces.ToDictionary(Function(z) z.GUID)
            Return If(SDic.ContainsKey(GUID), SDic(GUID), Nothing)
        End Get
    End Property
End Class
