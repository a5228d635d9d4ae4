''' <summary>
''' Holds one thermal zone. It covers identity, placement through origin and relative north, ceiling
''' height and volume hints, and references to equipment schedules, infiltration, people, lights,
''' humidistat, thermostat control and TBD internal condition. It also holds exposure quantities, a
''' Z range and the list of its surfaces. clsIDFSurface finds its zone through ParentZoneIndex, and
''' its Tas3DInputArray adds this zone's X, Y and Z origin to every vertex, so the origin must be
''' set before that call. The class has no logic of its own.
''' </summary>
Public Class clsIDFZone

  Private myName As String
  Private myOurDescription As String
  Private myCeilingHeight As Single = -1        'for those zones that specify the ceiling height
  ''' <summary>
  ''' Has no initialiser and so starts at 0 until set.
  ''' </summary>
  Private myMultiplier As Long
  Private myRelativeNorth As Single = 0       'I-P only
  Private myVolume As Single = -1             'for those zones that specify the volume
  Private myXOrigin As Single                 'I-P
  Private myYOrigin As Single                 'I_P
  Private myZOrigin As Single                 'I_P
  Private myArea As Single                    'a seeded value - area is totalled from the underlying floor surfaces

  ''' <summary>
  ''' The reference indices in this block start at -1 until assigned, whereas EquipRadFraction and
  ''' TBDFileICIndex start at 0.
  ''' </summary>
  Private myEquipLatSchedIndex As Long = -1
  Private myEquipRadFraction As Single
  Private myEquipSensSchedIndex As Long = -1

  Private myExposedPerimeter As Single         'PEAK calculation

  Private myExposedSurfaceArea As Single
  Private myExposedWallArea As Single

  Private myFacadeLength As Single             'PEAK calculation

  Private myHumidistatIndex As Long = -1

  Private myInfiltrationSchedIndex As Long = -1

  Private myLightsIndex As Long = -1
  Private myPeopleIndex As Long = -1
  ''' <summary>
  ''' The seeds are inverted, so MaxZ stays below MinZ until real heights are recorded. A zone still
  ''' showing -999999 and 999999 has no Z extent yet.
  ''' </summary>
  Private myMaxZ As Single = -999999 'for zone builder
  Private myMinZ As Single = 999999

  ''' <summary>
  ''' Exposed read-only as SurfaceIndex, so callers add surface indices to this same list.
  ''' </summary>
  Private mySurfaceIndices As New List(Of Long)

  ''' <summary>
  ''' Backing field for TBDICIndex; it starts at 0 because it has no initialiser.
  ''' </summary>
  Private TBDFileICIndex As Long

  Private myThermZCIndex As Long = -1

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

  Public Property OurDescription() As String
    Get
      OurDescription = myOurDescription
    End Get
    Set(ByVal Value As String)
      myOurDescription = Value
    End Set
  End Property

  ''' <summary>
  ''' Returns the stored value unchanged; the getter does not total anything from the zone's
  ''' surfaces.
  ''' </summary>
  Public Property Area() As Single
    Get
      Area = myArea
    End Get
    Set(ByVal Value As Single)
      myArea = Value
    End Set
  End Property

  Public Property CeilingHeight() As Single
    Get
      CeilingHeight = myCeilingHeight
    End Get
    Set(ByVal Value As Single)
      myCeilingHeight = Value
    End Set
  End Property

  Public Property EquipLatSchedIndex() As Long
    Get
      EquipLatSchedIndex = myEquipLatSchedIndex
    End Get
    Set(ByVal Value As Long)
      myEquipLatSchedIndex = Value
    End Set
  End Property

  Public Property EquipRadFraction() As Single
    Get
      EquipRadFraction = myEquipRadFraction
    End Get
    Set(ByVal Value As Single)
      myEquipRadFraction = Value
    End Set
  End Property

  Public Property EquipSensSchedIndex() As Long
    Get
      EquipSensSchedIndex = myEquipSensSchedIndex
    End Get
    Set(ByVal Value As Long)
      myEquipSensSchedIndex = Value
    End Set
  End Property

  Public Property ExposedPerimeter() As Single
    Get
      ExposedPerimeter = myExposedPerimeter
    End Get
    Set(ByVal Value As Single)
      myExposedPerimeter = Value
    End Set
  End Property

  Public Property ExposedSurfaceArea() As Single
    Get
      ExposedSurfaceArea = myExposedSurfaceArea
    End Get
    Set(ByVal Value As Single)
      myExposedSurfaceArea = Value
    End Set
  End Property

  Public Property ExposedWallArea() As Single
    Get
      ExposedWallArea = myExposedWallArea
    End Get
    Set(ByVal Value As Single)
      myExposedWallArea = Value
    End Set
  End Property

  Public Property FacadeLength() As Single
    Get
      FacadeLength = myFacadeLength
    End Get
    Set(ByVal Value As Single)
      myFacadeLength = Value
    End Set
  End Property

  Public Property HumidistatIndex() As Long
    Get
      HumidistatIndex = myHumidistatIndex
    End Get
    Set(ByVal Value As Long)
      myHumidistatIndex = Value
    End Set
  End Property

  Public Property InfiltrationSchedIndex() As Long
    Get
      InfiltrationSchedIndex = myInfiltrationSchedIndex
    End Get
    Set(ByVal Value As Long)
      myInfiltrationSchedIndex = Value
    End Set
  End Property

  Public Property LightsIndex() As Long
    Get
      LightsIndex = myLightsIndex
    End Get
    Set(ByVal Value As Long)
      myLightsIndex = Value
    End Set
  End Property

  Public Property MaxZ() As Single
    Get
      MaxZ = myMaxZ
    End Get
    Set(ByVal Value As Single)
      myMaxZ = Value
    End Set
  End Property

  Public Property MinZ() As Single
    Get
      MinZ = myMinZ
    End Get
    Set(ByVal Value As Single)
      myMinZ = Value
    End Set
  End Property

  Public Property Multiplier() As Long
    Get
      Multiplier = myMultiplier
    End Get
    Set(ByVal Value As Long)
      myMultiplier = Value
    End Set
  End Property

  Public Property PeopleIndex() As Long
    Get
      PeopleIndex = myPeopleIndex
    End Get
    Set(ByVal Value As Long)
      myPeopleIndex = Value
    End Set
  End Property

  Public Property RelativeNorth() As Single
    Get
      RelativeNorth = myRelativeNorth
    End Get
    Set(ByVal Value As Single)
      myRelativeNorth = Value
    End Set
  End Property

  Public ReadOnly Property SurfaceIndex As List(Of Long)
    Get
      SurfaceIndex = mySurfaceIndices
    End Get
  End Property

  Public Property TBDICIndex() As Long
    Get
      TBDICIndex = TBDFileICIndex
    End Get
    Set(ByVal Value As Long)
      TBDFileICIndex = Value
    End Set
  End Property

  Public Property ThermZCIndex() As Long
    Get
      ThermZCIndex = myThermZCIndex
    End Get
    Set(ByVal Value As Long)
      myThermZCIndex = Value
    End Set
  End Property

  Public Property Volume() As Single
    Get
      Volume = myVolume
    End Get
    Set(ByVal Value As Single)
      myVolume = Value
    End Set
  End Property

  Public Property XOrigin() As Single
    Get
      XOrigin = myXOrigin
    End Get
    Set(ByVal Value As Single)
      myXOrigin = Value
    End Set
  End Property

  Public Property YOrigin() As Single
    Get
      YOrigin = myYOrigin
    End Get
    Set(ByVal Value As Single)
      myYOrigin = Value
    End Set
  End Property

  Public Property ZOrigin() As Single
    Get
      ZOrigin = myZOrigin
    End Get
    Set(ByVal Value As Single)
      myZOrigin = Value
    End Set
  End Property

End Class
