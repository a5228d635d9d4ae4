''' <summary>
''' Tree header node that holds ZoneNode children for one side of the include/exclude split. Besides
''' its tree children it keeps a dictionary of the same zones keyed by GUID, and ZoneSelectionHelper
''' updates both together. Its label is fixed at construction, and the helper tells the two headers
''' apart by the text "Included" or "Excluded".
''' </summary>
Public Class IncludeExcludeNode

    Inherits EDSL.Controls.Tree.Node


    Sub New(label As String)
        zoneNameField = label
        zoneNodeCollection = New Generic.Dictionary(Of Guid, ZoneNode)
    End Sub

    Dim zoneNameField As String
    Dim bIncludeField As Boolean = False
    Dim zoneNodecollectionField As Generic.Dictionary(Of Guid, ZoneNode)

    Public Property zoneNodeCollection As Generic.Dictionary(Of Guid, ZoneNode)
        Get
            Return zoneNodecollectionField
        End Get
        Set(value As Generic.Dictionary(Of Guid, ZoneNode))
            zoneNodecollectionField = value
        End Set
    End Property


    Public Property IsIncluded As Boolean
        Get
            Return bIncludeField
        End Get
        Set(value As Boolean)
            bIncludeField = value
        End Set
    End Property

    Public ReadOnly Property zoneName As String
        Get
            Return zoneNameField
        End Get
    End Property

End Class
