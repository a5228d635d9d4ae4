''' <summary>
''' Names a zone group that points at one zone list, both by index and by name, and carries a
''' multiplier for that list. It is a plain data holder.
''' </summary>
Public Class clsIDFZoneGroup

  Private myName As String
  Private myZoneListIndex As Long
  ''' <summary>
  ''' Starts at 0 because no initialiser is given.
  ''' </summary>
  Private myZoneListMultiplier As Long
  Private myZoneListName As String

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

  Public Property ZoneListIndex() As Long
    Get
      ZoneListIndex = myZoneListIndex
    End Get
    Set(ByVal Value As Long)
      myZoneListIndex = Value
    End Set
  End Property

  Public Property ZoneListMultiplier() As Long
    Get
      ZoneListMultiplier = myZoneListMultiplier
    End Get
    Set(ByVal Value As Long)
      myZoneListMultiplier = Value
    End Set
  End Property

  Public Property ZoneListName() As String
    Get
      ZoneListName = myZoneListName
    End Get
    Set(ByVal Value As String)
      myZoneListName = Value
    End Set
  End Property

End Class
