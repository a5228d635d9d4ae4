''' <summary>
''' Stores a thermostat setpoint definition: a type value plus the heating and cooling setpoint
''' schedules, each held both as an index and as a name. It is a plain data holder with no logic.
''' </summary>
Public Class clsIDFThermSetpoint

  Private myName As String
  ''' <summary>
  ''' The index and name for each schedule are independent fields. Setting one does not update the
  ''' other, so whoever fills them must keep them consistent.
  ''' </summary>
  Private myCoolSetpointSchedIndex As Long
  Private myCoolSetpointSchedName As String
  Private myHeatSetpointSchedIndex As Long
  Private myHeatSetpointSchedName As String
  ''' <summary>
  ''' Stored as given, with no range check or mapping.
  ''' </summary>
  Private myTSType As Long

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

  Public Property CoolSetpointSchedIndex() As Long
    Get
      CoolSetpointSchedIndex = myCoolSetpointSchedIndex
    End Get
    Set(ByVal Value As Long)
      myCoolSetpointSchedIndex = Value
    End Set
  End Property

  Public Property CoolSetpointSchedName() As String
    Get
      CoolSetpointSchedName = myCoolSetpointSchedName
    End Get
    Set(ByVal Value As String)
      myCoolSetpointSchedName = Value
    End Set
  End Property

  Public Property HeatSetpointSchedIndex() As Long
    Get
      HeatSetpointSchedIndex = myHeatSetpointSchedIndex
    End Get
    Set(ByVal Value As Long)
      myHeatSetpointSchedIndex = Value
    End Set
  End Property

  Public Property HeatSetpointSchedName() As String
    Get
      HeatSetpointSchedName = myHeatSetpointSchedName
    End Get
    Set(ByVal Value As String)
      myHeatSetpointSchedName = Value
    End Set
  End Property

  Public Property TSType() As Long
    Get
      TSType = myTSType
    End Get
    Set(ByVal Value As Long)
      myTSType = Value
    End Set
  End Property

End Class
