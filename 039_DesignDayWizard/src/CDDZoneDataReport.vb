''' <summary>
''' Holds zone-level cooling figures and descriptive strings as plain get/set properties.
''' CDDICAndZoneResultsDataReport rows keep a reference to an instance and read these values through
''' their own read-only properties. Editing an instance therefore changes what every row that points
''' at it reports.
''' </summary>
Public Class CDDZoneDataReport

    Private _ZoneName As String
    Public Property ZoneName() As String
        Get
            Return _ZoneName
        End Get
        Set(ByVal value As String)
            _ZoneName = value
        End Set
    End Property

    Private _LightingFunction As String
    Public Property LightingFunction() As String
        Get
            Return _LightingFunction
        End Get
        Set(ByVal value As String)
            _LightingFunction = value
        End Set
    End Property

    Private _VentilationFunction As String
    Public Property VentilationFunction() As String
        Get
            Return _VentilationFunction
        End Get
        Set(ByVal value As String)
            _VentilationFunction = value
        End Set
    End Property

    Private _Area As Double
    Public Property Area() As Double
        Get
            Return _Area
        End Get
        Set(ByVal value As Double)
            _Area = value
        End Set
    End Property

    Private _Volume As Double
    Public Property Volume() As Double
        Get
            Return _Volume
        End Get
        Set(ByVal value As Double)
            _Volume = value
        End Set
    End Property

    ''' <summary>
    ''' A Single, so it keeps about seven significant digits. Rows expose it widened to Double.
    ''' </summary>
    Private _SizeFactor As Single
    Public Property SizeFactor() As Single
        Get
            Return _SizeFactor
        End Get
        Set(ByVal value As Single)
            _SizeFactor = value
        End Set
    End Property

    Private _CoolingLoad As Single
    Public Property CoolingLoad() As Single
        Get
            Return _CoolingLoad
        End Get
        Set(ByVal value As Single)
            _CoolingLoad = value
        End Set
    End Property

    ''' <summary>
    ''' Stored, not derived from CoolingLoad and Area. A CoolingLoad of 5000 with Area 100 reads 50
    ''' only if a caller assigns 50. When Area is 0, the caller decides what value to store.
    ''' </summary>
    Private _CoolingLoadPerArea As Single
    Public Property CoolingLoadPerArea() As Single
        Get
            Return _CoolingLoadPerArea
        End Get
        Set(ByVal value As Single)
            _CoolingLoadPerArea = value
        End Set
    End Property

    Private _CoolingLoadPerVolume As Single
    Public Property CoolingLoadPerVolume() As Single
        Get
            Return _CoolingLoadPerVolume
        End Get
        Set(ByVal value As Single)
            _CoolingLoadPerVolume = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False and is independent of CoolingLoad. A nonzero load can sit beside False
    ''' unless the caller keeps the two in step.
    ''' </summary>
    Private _HasCooling As Boolean
    Public Property HasCooling() As Boolean
        Get
            Return _HasCooling
        End Get
        Set(ByVal value As Boolean)
            _HasCooling = value
        End Set
    End Property

    ''' <summary>
    ''' Rows forward this as ReportOrderedInt. No sorting happens here.
    ''' </summary>
    Private _ReportOrderInt As Integer
    Public Property ReportOrderInt() As Integer
        Get
            Return _ReportOrderInt
        End Get
        Set(ByVal value As Integer)
            _ReportOrderInt = value
        End Set
    End Property
End Class
