''' <summary>
''' Holds a named list of zones as two parallel lists, one of indices and one of names, plus a
''' free-text details string.
''' </summary>
Public Class clsIDFZoneList

  Private myName As String
  ''' <summary>
  ''' Entry i of ZoneIndex pairs with entry i of ZoneNames. Both lists are exposed read-only, so
  ''' callers fill these instances in place and must keep them the same length.
  ''' </summary>
  Private myZoneIndex As New List(Of Long)
  Private myZoneNames As New List(Of String)

  Private myDetails As String

  Public Sub New()

  End Sub

  Public Property Name() As String
    Get
      Name = myName
    End Get
    Set(ByVal Value As String)
      myName = Value
    End Set
  End Property

  Public Property Details() As String
    Get
      Details = myDetails
    End Get
    Set(ByVal Value As String)
      myDetails = Value
    End Set
  End Property

  Public ReadOnly Property ZoneIndex As List(Of Long)
    Get
      ZoneIndex = myZoneIndex
    End Get
  End Property

  Public ReadOnly Property ZoneNames As List(Of String)
    Get
      ZoneNames = myZoneNames
    End Get
  End Property

End Class
