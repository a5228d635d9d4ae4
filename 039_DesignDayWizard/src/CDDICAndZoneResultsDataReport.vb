''' <summary>
''' Holds one per-hour row of cooling figures linked to a zone object. The settable properties carry
''' the row's own values, such as infiltration, gains and HourlyCoolingLoad. The read-only
''' properties forward to ParentZoneDataObject, a CDDZoneDataReport, each time they are read.
''' ParentZoneDataObject must be assigned before any forwarded property is read, or the getter
''' throws a NullReferenceException. The forwarded values are read live rather than copied, so every
''' row that holds the same parent shows later edits to it.
''' </summary>
Public Class CDDICAndZoneResultsDataReport
    ''' <summary>
    ''' There is no range check, so any Integer is accepted. Code that indexes by hour has to
    ''' validate the value itself.
    ''' </summary>
    Private _Hour As Integer
    Public Property Hour() As Integer
        Get
            Return _Hour
        End Get
        Set(ByVal value As Integer)
            _Hour = value
        End Set
    End Property

    Private _Infiltration As Single
    Public Property Infiltration() As Single
        Get
            Return _Infiltration
        End Get
        Set(ByVal value As Single)
            _Infiltration = value
        End Set
    End Property

    ''' <summary>
    ''' Ventilation, Lighting and CoolingSetpoint are Strings, while the other per-hour values are
    ''' Single. They hold text as given and cannot be summed or compared as numbers without parsing.
    ''' </summary>
    Private _Ventilation As String
    Public Property Ventilation() As String
        Get
            Return _Ventilation
        End Get
        Set(ByVal value As String)
            _Ventilation = value
        End Set
    End Property

    Private _Lighting As String
    Public Property Lighting() As String
        Get
            Return _Lighting
        End Get
        Set(ByVal value As String)
            _Lighting = value
        End Set
    End Property

    Private _SensibleOccupancy As Single
    Public Property SensibleOccupancy() As Single
        Get
            Return _SensibleOccupancy
        End Get
        Set(ByVal value As Single)
            _SensibleOccupancy = value
        End Set
    End Property

    Private _latentOccupancy As Single
    Public Property latentOccupancy() As Single
        Get
            Return _latentOccupancy
        End Get
        Set(ByVal value As Single)
            _latentOccupancy = value
        End Set
    End Property

    Private _SensibleEquipment As Single
    Public Property SensibleEquipment() As Single
        Get
            Return _SensibleEquipment
        End Get
        Set(ByVal value As Single)
            _SensibleEquipment = value
        End Set
    End Property

    Private _LatentEquipment As Single
    Public Property LatentEquipment() As Single
        Get
            Return _LatentEquipment
        End Get
        Set(ByVal value As Single)
            _LatentEquipment = value
        End Set
    End Property

    Private _CoolingSetpoint As String
    Public Property CoolingSetpoint() As String
        Get
            Return _CoolingSetpoint
        End Get
        Set(ByVal value As String)
            _CoolingSetpoint = value
        End Set
    End Property

    Private _SolarGain As Single
    Public Property SolarGain() As Single
        Get
            Return _SolarGain
        End Get
        Set(ByVal value As Single)
            _SolarGain = value
        End Set
    End Property

    Private _LightingResults As Single
    Public Property LightingResults() As Single
        Get
            Return _LightingResults
        End Get
        Set(ByVal value As Single)
            _LightingResults = value
        End Set
    End Property

    Private _InfVentGain As Single
    Public Property InfVentGain() As Single
        Get
            Return _InfVentGain
        End Get
        Set(ByVal value As Single)
            _InfVentGain = value
        End Set
    End Property

    Private _AirMovementGain As Single
    Public Property AirMovementGain() As Single
        Get
            Return _AirMovementGain
        End Get
        Set(ByVal value As Single)
            _AirMovementGain = value
        End Set
    End Property

    Private _BuildingHeatTransfer As Single
    Public Property BuildingHeatTransfer() As Single
        Get
            Return _BuildingHeatTransfer
        End Get
        Set(ByVal value As Single)
            _BuildingHeatTransfer = value
        End Set
    End Property

    Private _ExternalConduction As Single
    Public Property ExternalConduction() As Single
        Get
            Return _ExternalConduction
        End Get
        Set(ByVal value As Single)
            _ExternalConduction = value
        End Set
    End Property

    Private _SensibleOccupancyAndEquipmentGain As Single
    Public Property SensibleOccupancyAndEquipmentGain() As Single
        Get
            Return _SensibleOccupancyAndEquipmentGain
        End Get
        Set(ByVal value As Single)
            _SensibleOccupancyAndEquipmentGain = value
        End Set
    End Property

    ''' <summary>
    ''' Stored apart from the gain and conduction properties above. It is not their sum unless the
    ''' caller assigns it that way.
    ''' </summary>
    Private _HourlyCoolingLoad As Single
    Public Property HourlyCoolingLoad() As Single
        Get
            Return _HourlyCoolingLoad
        End Get
        Set(ByVal value As Single)
            _HourlyCoolingLoad = value
        End Set
    End Property

    ''' <summary>
    ''' Assigned by reference, so setting a different parent later changes every forwarded value of
    ''' this row at once.
    ''' </summary>
    Private _ParentZoneDataObject As CDDZoneDataReport
    Public Property ParentZoneDataObject() As CDDZoneDataReport
        Get
            Return _ParentZoneDataObject
        End Get
        Set(ByVal value As CDDZoneDataReport)
            _ParentZoneDataObject = value
        End Set
    End Property

    Public ReadOnly Property ZoneName() As String
        Get
            Return ParentZoneDataObject.ZoneName

        End Get
    End Property

    Public ReadOnly Property LightingFunction() As String
        Get
            Return ParentZoneDataObject.LightingFunction
        End Get
    End Property

    Public ReadOnly Property VentilationFunction() As String
        Get
            Return ParentZoneDataObject.VentilationFunction
        End Get
    End Property

    ''' <summary>
    ''' Area and Volume pass the parent's Double values through unchanged.
    ''' </summary>
    Public ReadOnly Property Area() As Double
        Get
            Return ParentZoneDataObject.Area
        End Get
    End Property


    Public ReadOnly Property Volume() As Double
        Get
            Return ParentZoneDataObject.Volume
        End Get
    End Property

    ''' <summary>
    ''' Widens the parent's Single to Double, so a stored 1.1 comes back as 1.10000002384186 rather
    ''' than 1.1.
    ''' </summary>
    Public ReadOnly Property SizeFactor() As Double
        Get
            Return ParentZoneDataObject.SizeFactor
        End Get
    End Property

    ''' <summary>
    ''' Reads the parent's flag when called, and gives False if the parent never set it.
    ''' </summary>
    Public ReadOnly Property HasCooling() As Boolean
        Get
            Return ParentZoneDataObject.HasCooling
        End Get

    End Property

    ''' <summary>
    ''' CoolingLoad and the two normalised figures come from the parent and are separate from this
    ''' row's HourlyCoolingLoad. No code here relates the per-hour value to the zone-level one.
    ''' </summary>
    Public ReadOnly Property CoolingLoad() As Single
        Get
            Return ParentZoneDataObject.CoolingLoad
        End Get
    End Property


    Public ReadOnly Property CoolingLoadPerArea() As Single
        Get
            Return ParentZoneDataObject.CoolingLoadPerArea
        End Get
    End Property


    Public ReadOnly Property CoolingLoadPerVolume() As Single
        Get
            Return ParentZoneDataObject.CoolingLoadPerVolume
        End Get
    End Property

    ''' <summary>
    ''' The name differs from the parent's ReportOrderInt, but the value is returned unchanged, and
    ''' is 0 when the parent never set it.
    ''' </summary>
    Public ReadOnly Property ReportOrderedInt() As Integer
        Get
            Return ParentZoneDataObject.ReportOrderInt
        End Get
    End Property
End Class
