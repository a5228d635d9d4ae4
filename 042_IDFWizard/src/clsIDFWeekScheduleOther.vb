''' <summary>
''' Represents a week schedule as ten day slots, addressed 0 to 9. Each slot holds a day-schedule
''' index, a day-schedule name and an interval flag, kept in three parallel arrays.
''' </summary>
Public Class clsIDFWeekScheduleOther

  Private myName As String
  ''' <summary>
  ''' Indices are kept as text: the setter stores CStr of the Long and the getter parses it back
  ''' with CLng, so 12 is stored as "12" and read back as 12.
  ''' </summary>
  Private myDSchedIndex(9) As String
  Private myDSchedNames(9) As String
  Private myUseDSInterval(9) As Boolean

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
      DSchedIndex = CLng(myDSchedIndex(CInt(Index)))
    End Get
    Set(value As Long)
      myDSchedIndex(CInt(Index)) = CStr(value)
    End Set
  End Property

  Public Property DSchedNames(ByVal Index As Long) As String
    Get
      DSchedNames = myDSchedNames(CInt(Index))
    End Get
    Set(ByVal Value As String)
      myDSchedNames(CInt(Index)) = Value
    End Set
  End Property

  Public Property UseDSInterval(ByVal Index As Long) As Boolean
    Get
      UseDSInterval = myUseDSInterval(CInt(Index))
    End Get
    Set(ByVal Value As Boolean)
      myUseDSInterval(CInt(Index)) = Value
    End Set
  End Property

End Class
