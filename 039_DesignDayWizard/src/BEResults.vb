''' <summary>
''' Hold heat-loss result values as plain property bags. Each property only stores and returns its
''' private field, so values start at 0, Nothing or False until a caller assigns them.
''' BuildingBEResults pairs a name with a heat loss, a surface area and a flag. BEresults adds zone
''' strings, air-movement losses, totals, normalised figures, ordering and emitter data.
''' BuildingResults holds similar totals with no name or zone. No code here keeps totals or
''' per-volume figures consistent with their inputs; the caller that fills them must do that.
''' </summary>
Public Class BuildingBEResults
    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _heatLoss As Double
    Public Property heatLoss() As Double
        Get
            Return _heatLoss
        End Get
        Set(ByVal value As Double)
            _heatLoss = value
        End Set
    End Property

    Private _SurfaceArea As Double
    Public Property SurfaceArea() As Double
        Get
            Return _SurfaceArea
        End Get
        Set(ByVal value As Double)
            _SurfaceArea = value
        End Set
    End Property

    ''' <summary>
    ''' An ordinary flag that defaults to False. It is not set from Name, heatLoss or SurfaceArea,
    ''' so it is True only when a caller sets it.
    ''' </summary>
    Private _isNull As Boolean
    Public Property isNull() As Boolean
        Get
            Return _isNull
        End Get
        Set(ByVal value As Boolean)
            _isNull = value
        End Set
    End Property
End Class
''' <summary>
''' Repeats Name, heatLoss and SurfaceArea from BuildingBEResults without inheriting from it, so
''' changing one class does not change the other.
''' </summary>
Public Class BEresults
    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _heatLoss As Double
    Public Property heatLoss() As Double
        Get
            Return _heatLoss
        End Get
        Set(ByVal value As Double)
            _heatLoss = value
        End Set
    End Property

    Private _SurfaceArea As Double
    Public Property SurfaceArea() As Double
        Get
            Return _SurfaceArea
        End Get
        Set(ByVal value As Double)
            _SurfaceArea = value
        End Set
    End Property

    Private _zone As String
    Public Property zone() As String
        Get
            Return _zone
        End Get
        Set(ByVal value As String)
            _zone = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a String with no format check, so an empty or malformed value is stored and returned
    ''' as it is.
    ''' </summary>
    Private _ZoneGuid As String
    Public Property ZoneGuid() As String
        Get
            Return _ZoneGuid
        End Get
        Set(ByVal value As String)
            _ZoneGuid = value
        End Set
    End Property

    ''' <summary>
    ''' Kept separately from heatLoss. Setting one never updates the other, so code that reads both
    ''' must know which one holds the figure it wants.
    ''' </summary>
    Private _totalBEHeatLoss As Double
    Public Property totalBEHeatLoss() As Double
        Get
            Return _totalBEHeatLoss
        End Get
        Set(ByVal value As Double)
            _totalBEHeatLoss = value
        End Set
    End Property

    Private _DesignZoneDB As Double
    Public Property DesignZoneDB() As Double
        Get
            Return _DesignZoneDB
        End Get
        Set(ByVal value As Double)
            _DesignZoneDB = value
        End Set
    End Property

    Private _infiltration As Double
    Public Property infiltration() As Double
        Get
            Return _infiltration
        End Get
        Set(ByVal value As Double)
            _infiltration = value
        End Set
    End Property

    Private _ventilation As Double
    Public Property ventilation() As Double
        Get
            Return _ventilation
        End Get
        Set(ByVal value As Double)
            _ventilation = value
        End Set
    End Property

    Private _volume As Double
    Public Property volume() As Double
        Get
            Return _volume
        End Get
        Set(ByVal value As Double)
            _volume = value
        End Set
    End Property

    Private _infLoss As Double
    Public Property infLoss() As Double
        Get
            Return _infLoss
        End Get
        Set(ByVal value As Double)
            _infLoss = value
        End Set
    End Property

    Private _ventLoss As Double
    Public Property ventLoss() As Double
        Get
            Return _ventLoss
        End Get
        Set(ByVal value As Double)
            _ventLoss = value
        End Set
    End Property

    ''' <summary>
    ''' Stored apart from infLoss and ventLoss and not computed from them. For example, infLoss 200
    ''' and ventLoss 300 leave this at 0 until it is set.
    ''' </summary>
    Private _airMovementLoss As Double
    Public Property airMovementLoss() As Double
        Get
            Return _airMovementLoss
        End Get
        Set(ByVal value As Double)
            _airMovementLoss = value
        End Set
    End Property

    ''' <summary>
    ''' Not recalculated from totalBEHeatLoss or airMovementLoss. Changing either later leaves this
    ''' value stale until it is assigned again.
    ''' </summary>
    Private _totalZoneHeatLoss As Double
    Public Property totalZoneHeatLoss() As Double
        Get
            Return _totalZoneHeatLoss
        End Get
        Set(ByVal value As Double)
            _totalZoneHeatLoss = value
        End Set
    End Property

    ''' <summary>
    ''' Stored, not derived. With totalZoneHeatLoss 1200 and volume 300, this reads 4 only if a
    ''' caller writes 4. A volume of 0 gives Infinity or NaN in Double division, and this setter
    ''' accepts either.
    ''' </summary>
    Private _totalZoneHeatLossPerVolume As Double
    Public Property totalZoneHeatLossPerVolume() As Double
        Get
            Return _totalZoneHeatLossPerVolume
        End Get
        Set(ByVal value As Double)
            _totalZoneHeatLossPerVolume = value
        End Set
    End Property

    Private _floorArea As Double
    Public Property floorArea() As Double
        Get
            Return _floorArea
        End Get
        Set(ByVal value As Double)
            _floorArea = value
        End Set
    End Property

    Private _totalZoneHeatLossPerFloorArea As Double
    Public Property totalZoneHeatLossPerFloorArea() As Double
        Get
            Return _totalZoneHeatLossPerFloorArea
        End Get
        Set(ByVal value As Double)
            _totalZoneHeatLossPerFloorArea = value
        End Set
    End Property

    ''' <summary>
    ''' This is a Single, unlike the Double fields around it, so it keeps about seven significant
    ''' digits. A Double such as 1.1 is read back as 1.10000002384186 once widened again.
    ''' </summary>
    Private _sizeFactor As Single
    Public Property sizeFactor() As Single
        Get
            Return _sizeFactor
        End Get
        Set(ByVal value As Single)
            _sizeFactor = value
        End Set
    End Property

    ''' <summary>
    ''' A plain Integer that defaults to 0. No sorting happens here, so ordering and the handling of
    ''' duplicate values are left to the caller.
    ''' </summary>
    Private _orderInt As Integer
    Public Property orderInt() As Integer
        Get
            Return _orderInt
        End Get
        Set(ByVal value As Integer)
            _orderInt = value
        End Set
    End Property

    ''' <summary>
    ''' radprop and emitterType are stored with no link between them. No check is made that the
    ''' number lies in a range or that the string names a known value.
    ''' </summary>
    Private _radprop As Double
    Public Property radprop() As Double
        Get
            Return _radprop
        End Get
        Set(ByVal value As Double)
            _radprop = value
        End Set
    End Property

    Private _emitterType As String
    Public Property emitterType() As String
        Get
            Return _emitterType
        End Get
        Set(ByVal value As String)
            _emitterType = value
        End Set
    End Property
End Class

''' <summary>
''' Holds building-wide figures under the same stored-not-derived rule as BEresults. The name here
''' is totalHeatLoss and the name there is totalZoneHeatLoss, so code that copies between the two
''' must map names by hand.
''' </summary>
Public Class BuildingResults
    Private _totalBEHeatLoss As Double
    Public Property totalBEHeatLoss() As Double
        Get
            Return _totalBEHeatLoss
        End Get
        Set(ByVal value As Double)
            _totalBEHeatLoss = value
        End Set
    End Property

    Private _volume As Double
    Public Property volume() As Double
        Get
            Return _volume
        End Get
        Set(ByVal value As Double)
            _volume = value
        End Set
    End Property

    Private _infLoss As Double
    Public Property infLoss() As Double
        Get
            Return _infLoss
        End Get
        Set(ByVal value As Double)
            _infLoss = value
        End Set
    End Property

    Private _ventLoss As Double
    Public Property ventLoss() As Double
        Get
            Return _ventLoss
        End Get
        Set(ByVal value As Double)
            _ventLoss = value
        End Set
    End Property

    Private _airMovementLoss As Double
    Public Property airMovementLoss() As Double
        Get
            Return _airMovementLoss
        End Get
        Set(ByVal value As Double)
            _airMovementLoss = value
        End Set
    End Property

    Private _totalHeatLoss As Double
    Public Property totalHeatLoss() As Double
        Get
            Return _totalHeatLoss
        End Get
        Set(ByVal value As Double)
            _totalHeatLoss = value
        End Set
    End Property

    ''' <summary>
    ''' With totalHeatLoss 50000 and volume 2500, the matching value is 20, but only if it is
    ''' assigned. The same holds for totalHeatLossPerFloorArea and floorArea.
    ''' </summary>
    Private _totalHeatLossPerVolume As Double
    Public Property totalHeatLossPerVolume() As Double
        Get
            Return _totalHeatLossPerVolume
        End Get
        Set(ByVal value As Double)
            _totalHeatLossPerVolume = value
        End Set
    End Property

    Private _floorArea As Double
    Public Property floorArea() As Double
        Get
            Return _floorArea
        End Get
        Set(ByVal value As Double)
            _floorArea = value
        End Set
    End Property

    Private _totalHeatLossPerFloorArea As Double
    Public Property totalHeatLossPerFloorArea() As Double
        Get
            Return _totalHeatLossPerFloorArea
        End Get
        Set(ByVal value As Double)
            _totalHeatLossPerFloorArea = value
        End Set
    End Property
End Class
