' Wraps zone and internal-condition data in small holders. A clsEXPDummyZone copies a TBD zone's
' name and GUID when built, keeps the zone object and its index, and owns a collection of
' clsEXPDummyIC objects. Each clsEXPDummyIC carries a fixed name and a collection of day types.
' Because name and GUID are copied once, a later rename of the zone object does not reach them.
Imports System.Collections.ObjectModel
Imports TBD
Public Class clsEXPDummyIC
    Sub New(n As String)
        NameField = n
    End Sub
    Private NameField As String
    Public ReadOnly Property Name As String
        Get
            Return NameField
        End Get
    End Property

    ''' <summary>
    ''' Without type arguments this is the Visual Basic Collection, which is 1-based and takes items
    ''' of any type, unlike the 0-based generic DummyICs.
    ''' </summary>
    Private DayTypesField As New Collection
    Public ReadOnly Property DayTypes As Collection
        Get
            Return DayTypesField
        End Get
    End Property

End Class
Public Class clsEXPDummyZone

    Sub New(z As TBD.zone, zindex As Integer)

        NameField = z.name
        GUIDField = z.GUID
        ZoneField = z
        ZoneIndexField = zindex
    End Sub
    Private NameField As String
    Public ReadOnly Property Name As String
        Get
            Return Me.NameField
        End Get
    End Property

    Private GUIDField As String
    Public ReadOnly Property GUID As String
        Get
            Return Me.GUIDField
        End Get
    End Property

    Private ZoneField As zone
    Public ReadOnly Property Zone As zone
        Get
            Return Me.ZoneField
        End Get
    End Property

    Private ZoneIndexField As Integer
    Public ReadOnly Property ZoneIndex As Integer
        Get
            Return Me.ZoneIndexField
        End Get
    End Property

    Private DummyICsField As Collection(Of clsEXPDummyIC) = New Collection(Of clsEXPDummyIC)
    Public ReadOnly Property DummyICs As Collection(Of clsEXPDummyIC)
        Get
            Return Me.DummyICsField
        End Get
    End Property

End Class
