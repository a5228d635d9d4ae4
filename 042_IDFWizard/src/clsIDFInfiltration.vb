''' <summary>
''' Holds one infiltration definition for a zone: a name, a text for the calculation method, four
''' alternative flow quantities, and the schedule and zone that each is referenced both by index and
''' by name. The class is a plain data holder with property access. Copy duplicates an instance
''' field by field.
''' </summary>
Public Class clsIDFInfiltration

  Private myName As String
  ''' <summary>
  ''' The four flow quantities start at -1 rather than 0 until they are set, so an unset quantity
  ''' differs from an explicit zero. No other range check is made on them.
  ''' </summary>
  Private myAirChangesPerHour As Single = -1
  Private myDesFlowRate As Single = -1
  Private myDesFlowRateCalcMethod As String
  Private myFlowPerExtSurfArea As Single = -1
  Private myFlowPerFloorArea As Single = -1
  ''' <summary>
  ''' The index and name of the schedule are separate fields, and so are those of the zone below.
  ''' Setting one does not update the other, so whoever fills them must keep each pair consistent.
  ''' </summary>
  Private mySchedIndex As Long
  Private mySchedName As String
  Private myZoneIndex As Long
  Private myZoneName As String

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

  Public Property AirChangesPerHour() As Single
    Get
      AirChangesPerHour = myAirChangesPerHour
    End Get
    Set(ByVal Value As Single)
      myAirChangesPerHour = Value
    End Set
  End Property

  Public Property DesFlowRate() As Single
    Get
      DesFlowRate = myDesFlowRate
    End Get
    Set(ByVal Value As Single)
      myDesFlowRate = Value
    End Set
  End Property

  Public Property DesFlowRateCalcMethod() As String
    Get
      DesFlowRateCalcMethod = myDesFlowRateCalcMethod
    End Get
    Set(ByVal Value As String)
      myDesFlowRateCalcMethod = Value
    End Set
  End Property

  Public Property FlowPerExtSurfArea() As Single
    Get
      FlowPerExtSurfArea = myFlowPerExtSurfArea
    End Get
    Set(ByVal Value As Single)
      myFlowPerExtSurfArea = Value
    End Set
  End Property

  Public Property FlowPerFloorArea() As Single
    Get
      FlowPerFloorArea = myFlowPerFloorArea
    End Get
    Set(ByVal Value As Single)
      myFlowPerFloorArea = Value
    End Set
  End Property

  Public Property SchedIndex() As Long
    Get
      SchedIndex = mySchedIndex
    End Get
    Set(ByVal Value As Long)
      mySchedIndex = Value
    End Set
  End Property

  Public Property SchedName() As String
    Get
      SchedName = mySchedName
    End Get
    Set(ByVal Value As String)
      mySchedName = Value
    End Set
  End Property

  Public Property ZoneIndex() As Long
    Get
      ZoneIndex = myZoneIndex
    End Get
    Set(ByVal Value As Long)
      myZoneIndex = Value
    End Set
  End Property

  Public Property ZoneName() As String
    Get
      ZoneName = myZoneName
    End Get
    Set(ByVal Value As String)
      myZoneName = Value
    End Set
  End Property

  ''' <summary>
  ''' Returns a new instance with all ten fields copied through the property setters. Every field is
  ''' a value type or a String, so the copy shares no mutable state with the original and can be
  ''' edited freely.
  ''' </summary>
  Public Function Copy() As clsIDFInfiltration

    Dim Res As New clsIDFInfiltration

    Res.AirChangesPerHour = myAirChangesPerHour
    Res.DesFlowRate = myDesFlowRate
    Res.DesFlowRateCalcMethod = myDesFlowRateCalcMethod
    Res.FlowPerExtSurfArea = myFlowPerExtSurfArea
    Res.FlowPerFloorArea = myFlowPerFloorArea
    Res.Name = myName
    Res.SchedIndex = mySchedIndex
    Res.SchedName = mySchedName
    Res.ZoneIndex = myZoneIndex
    Res.ZoneName = myZoneName
    Return Res

  End Function

End Class
