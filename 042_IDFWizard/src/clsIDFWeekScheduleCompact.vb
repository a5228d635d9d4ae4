''' <summary>
''' Represents a compact week schedule. It has a name, an end day given both as a number and as
''' text, nine day-schedule indices addressed through a default indexed property, and a separate
''' list of compact day-schedule objects.
''' </summary>
Public Class clsIDFWeekScheduleCompact

  Private myName As String
  ''' <summary>
  ''' Declared with upper bound 8, so valid indices are 0 to 8 and any other index throws
  ''' IndexOutOfRangeException. Because DSchedIndex is Default, ws(3) reads slot 3.
  ''' </summary>
  Private myDSchedIndex(8) As Long
  Private myDScheds As New List(Of clsIDFDayScheduleCompact)
  Private myEndDayNum As Long
  Private myEndDayString As String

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

  Default Public Property DSchedIndex(ByVal Index As Long) As Long
    Get
      DSchedIndex = myDSchedIndex(CInt(Index))
    End Get
    Set(Value As Long)
      myDSchedIndex(CInt(Index)) = Value
    End Set
  End Property

  Public ReadOnly Property DScheds As List(Of clsIDFDayScheduleCompact)
    Get
      DScheds = myDScheds
    End Get
  End Property

  Public Property EndDayNum() As Long
    Get
      EndDayNum = myEndDayNum
    End Get
    Set(ByVal Value As Long)
      myEndDayNum = Value
    End Set
  End Property

  Public Property EndDayString() As String
    Get
      EndDayString = myEndDayString
    End Get
    Set(Value As String)
      myEndDayString = Value
    End Set
  End Property
End Class
