''' <summary>
''' Holds one set of internal conditions. It covers an infiltration reference; lighting, occupancy
''' and equipment loads with their radiant proportions; and schedules for lighting, occupancy,
''' equipment and the thermostat and humidistat limits, all referenced by index. The class is a
''' plain data holder with no logic, and every property stores and returns its value unchanged.
''' </summary>
Public Class clsIDFTBDInternalCondition

  ''' <summary>
  ''' No field has an initialiser, so every index starts at 0 and every number at 0.0 until set.
  ''' Unlike clsIDFZone, there is no -1 marker for an unassigned schedule.
  ''' </summary>
  Private myName As String
  Private myInfiltrationIndex As Long
  ''' <summary>
  ''' The proportion and fraction values are Singles with no range check; nothing here keeps them
  ''' between 0 and 1.
  ''' </summary>
  Private myLightingRadiantProp As Single
  Private myLightingScheduleIndex As Long
  Private myLightingWattsPerArea As Single
  Private myOccupancyFractionLatent As Single
  Private myOccupancyMetabolicRate As Single
  Private myOccupancyPeoplePerArea As Single
  Private myOccupancyRadiantProp As Single
  Private myOccupancyScheduleIndex As Long
  ''' <summary>
  ''' Equipment has separate latent and sensible schedule indices but only one radiant proportion,
  ''' whereas lighting and occupancy each have a single schedule.
  ''' </summary>
  Private myEquipmentLatentScheduleIndex As Long
  Private myEquipmentRadiantProp As Single
  Private myEquipmentSensibleScheduleIndex As Long
  ''' <summary>
  ''' The lower-limit and upper-limit schedule indices are independent fields. The class does not
  ''' relate a lower limit to its upper partner or order them.
  ''' </summary>
  Private myThermostatLLScheduleIndex As Long
  Private myThermostatULScheduleIndex As Long
  Private myHumidistatLLScheduleIndex As Long
  Private myHumidistatULScheduleIndex As Long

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

  Public Property EquipmentLatentScheduleIndex() As Long
    Get
      EquipmentLatentScheduleIndex = myEquipmentLatentScheduleIndex
    End Get
    Set(ByVal Value As Long)
      myEquipmentLatentScheduleIndex = Value
    End Set
  End Property

  Public Property EquipmentRadiantProp() As Single
    Get
      EquipmentRadiantProp = myEquipmentRadiantProp
    End Get
    Set(ByVal Value As Single)
      myEquipmentRadiantProp = Value
    End Set
  End Property

  Public Property EquipmentSensibleScheduleIndex() As Long
    Get
      EquipmentSensibleScheduleIndex = myEquipmentSensibleScheduleIndex
    End Get
    Set(ByVal Value As Long)
      myEquipmentSensibleScheduleIndex = Value
    End Set
  End Property

  Public Property HumidistatLLScheduleIndex() As Long
    Get
      HumidistatLLScheduleIndex = myHumidistatLLScheduleIndex
    End Get
    Set(ByVal Value As Long)
      myHumidistatLLScheduleIndex = Value
    End Set
  End Property

  Public Property HumidistatULScheduleIndex() As Long
    Get
      HumidistatULScheduleIndex = myHumidistatULScheduleIndex
    End Get
    Set(ByVal Value As Long)
      myHumidistatULScheduleIndex = Value
    End Set
  End Property

  ''' <summary>
  ''' Refers to an infiltration entry by index only. No name is kept alongside it, unlike the
  ''' index-and-name pairs in clsIDFInfiltration and clsIDFThermSetpoint.
  ''' </summary>
  Public Property InfiltrationIndex() As Long
    Get
      InfiltrationIndex = myInfiltrationIndex
    End Get
    Set(ByVal Value As Long)
      myInfiltrationIndex = Value
    End Set
  End Property

  Public Property LightingRadiantProp() As Single
    Get
      LightingRadiantProp = myLightingRadiantProp
    End Get
    Set(ByVal Value As Single)
      myLightingRadiantProp = Value
    End Set
  End Property

  Public Property LightingScheduleIndex() As Long
    Get
      LightingScheduleIndex = myLightingScheduleIndex
    End Get
    Set(ByVal Value As Long)
      myLightingScheduleIndex = Value
    End Set
  End Property

  Public Property LightingWattsPerArea() As Single
    Get
      LightingWattsPerArea = myLightingWattsPerArea
    End Get
    Set(ByVal Value As Single)
      myLightingWattsPerArea = Value
    End Set
  End Property

  Public Property OccupancyFractionLatent() As Single
    Get
      OccupancyFractionLatent = myOccupancyFractionLatent
    End Get
    Set(ByVal Value As Single)
      myOccupancyFractionLatent = Value
    End Set
  End Property

  Public Property OccupancyMetabolicRate() As Single
    Get
      OccupancyMetabolicRate = myOccupancyMetabolicRate
    End Get
    Set(ByVal Value As Single)
      myOccupancyMetabolicRate = Value
    End Set
  End Property

  ''' <summary>
  ''' Stored as given; the class does not use it to work out a head count from any area.
  ''' </summary>
  Public Property OccupancyPeoplePerArea() As Single
    Get
      OccupancyPeoplePerArea = myOccupancyPeoplePerArea
    End Get
    Set(ByVal Value As Single)
      myOccupancyPeoplePerArea = Value
    End Set
  End Property

  Public Property OccupancyRadiantProp() As Single
    Get
      OccupancyRadiantProp = myOccupancyRadiantProp
    End Get
    Set(ByVal Value As Single)
      myOccupancyRadiantProp = Value
    End Set
  End Property

  Public Property OccupancyScheduleIndex() As Long
    Get
      OccupancyScheduleIndex = myOccupancyScheduleIndex
    End Get
    Set(ByVal Value As Long)
      myOccupancyScheduleIndex = Value
    End Set
  End Property

  Public Property ThermostatLLScheduleIndex() As Long
    Get
      ThermostatLLScheduleIndex = myThermostatLLScheduleIndex
    End Get
    Set(ByVal Value As Long)
      myThermostatLLScheduleIndex = Value
    End Set
  End Property

  Public Property ThermostatULScheduleIndex() As Long
    Get
      ThermostatULScheduleIndex = myThermostatULScheduleIndex
    End Get
    Set(ByVal Value As Long)
      myThermostatULScheduleIndex = Value
    End Set
  End Property

End Class
