''' <summary>
''' Holds a zone thermostat control: the zone, a control-type schedule, a set of controls kept as
''' parallel index and name lists, and a flag with a schedule index for each of heating and cooling.
''' Copy produces an independent duplicate that includes fresh control lists. noControls reports how
''' many controls there are.
''' </summary>
Public Class clsIDFThermostatZC

  Private myName As String
  ''' <summary>
  ''' The two control lists are parallel: entry i of ControlIndex belongs with entry i of
  ''' ControlName. Both are exposed read-only, so callers add to these same list instances rather
  ''' than replacing them.
  ''' </summary>
  Private myControlIndex As New List(Of Long)
  Private myControlName As New List(Of String)
  Private myControlTypeSchedIndex As Long
  Private myControlTypeSchedName As String
  Private myZoneIndex As Long
  Private myZoneName As String

  Private myHeatingIdentical As Boolean
  Private myHeatSchedIndex As Long

  Private myCoolingIdentical As Boolean
  Private myCoolSchedIndex As Long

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

  Public ReadOnly Property ControlIndex As List(Of Long)
    Get
      ControlIndex = myControlIndex
    End Get
  End Property

  Public ReadOnly Property ControlName As List(Of String)
    Get
      ControlName = myControlName
    End Get
  End Property

  Public Property ControlTypeSchedIndex() As Long
    Get
      ControlTypeSchedIndex = myControlTypeSchedIndex
    End Get
    Set(ByVal Value As Long)
      myControlTypeSchedIndex = Value
    End Set
  End Property

  Public Property ControlTypeSchedName() As String
    Get
      ControlTypeSchedName = myControlTypeSchedName
    End Get
    Set(ByVal Value As String)
      myControlTypeSchedName = Value
    End Set
  End Property

  Public Property CoolingIdentical As Boolean
    Get
      CoolingIdentical = myCoolingIdentical
    End Get
    Set(value As Boolean)
      myCoolingIdentical = value
    End Set
  End Property

  Public Property CoolSchedIndex As Long
    Get
      CoolSchedIndex = myCoolSchedIndex
    End Get
    Set(value As Long)
      myCoolSchedIndex = value
    End Set
  End Property

  Public Property HeatingIdentical As Boolean
    Get
      HeatingIdentical = myHeatingIdentical
    End Get
    Set(value As Boolean)
      myHeatingIdentical = value
    End Set
  End Property

  Public Property HeatSchedIndex As Long
    Get
      HeatSchedIndex = myHeatSchedIndex
    End Get
    Set(value As Long)
      myHeatSchedIndex = value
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
  ''' Copies the control lists element by element into the new instance's own lists, so adding to
  ''' the copy's controls leaves the original untouched. The other fields are values or strings and
  ''' are assigned directly.
  ''' </summary>
  Public Function Copy() As clsIDFThermostatZC

    Dim Res As New clsIDFThermostatZC
    For Each lng As Long In myControlIndex
      Res.ControlIndex.Add(lng)
    Next
    For Each str As String In myControlName
      Res.ControlName.Add(str)
    Next
    Res.ControlTypeSchedIndex = myControlTypeSchedIndex
    Res.ControlTypeSchedName = myControlTypeSchedName

    Res.CoolingIdentical = myCoolingIdentical
    Res.CoolSchedIndex = myCoolSchedIndex

    Res.HeatingIdentical = myHeatingIdentical
    Res.HeatSchedIndex = myHeatSchedIndex

    Res.Name = myName

    Res.ZoneIndex = myZoneIndex
    Res.ZoneName = myZoneName

    Return Res

  End Function

  ''' <summary>
  ''' Counts ControlName only. If ControlIndex was filled to a different length, the result still
  ''' follows the name list; for example, two names and three indices give 2.
  ''' </summary>
  Public Function noControls() As Long

    Return myControlName.Count

  End Function

End Class
