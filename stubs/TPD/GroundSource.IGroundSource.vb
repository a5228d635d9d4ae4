' Stand-in for the host's TPD type library: ground source (borehole field) plant component with its g-function curve.
Partial Public Class GroundSource
    Implements IGroundSource

    Public Property Bhdiameter As Double
    Public Property Bhlength As Double
    Public Property GroundConductivity As Double
    Public Property GroundDensity As Double
    Public Property GroundHeatCapacity As Double
    Public Property GroutConductivity As Double
    Public Property PipeConductivity As Double
    Public Property PipeInDiameter As Double
    Public Property PipeOutDiameter As Double
    Public Property GroundTemp As Double

    Private Property IGroundSource_Bhdiameter As Double Implements IGroundSource.Bhdiameter
        Get
            Return Me.Bhdiameter
        End Get
        Set(value As Double)
            Me.Bhdiameter = value
        End Set
    End Property

    Private Property IGroundSource_Bhlength As Double Implements IGroundSource.Bhlength
        Get
            Return Me.Bhlength
        End Get
        Set(value As Double)
            Me.Bhlength = value
        End Set
    End Property

    Private Property IGroundSource_GfunctionReferenceRatio As Double Implements IGroundSource.GfunctionReferenceRatio
        Get
            Return Me.GfunctionReferenceRatio
        End Get
        Set(value As Double)
            Me.GfunctionReferenceRatio = value
        End Set
    End Property

    Private Property IGroundSource_GroundConductivity As Double Implements IGroundSource.GroundConductivity
        Get
            Return Me.GroundConductivity
        End Get
        Set(value As Double)
            Me.GroundConductivity = value
        End Set
    End Property

    Private Property IGroundSource_GroundDensity As Double Implements IGroundSource.GroundDensity
        Get
            Return Me.GroundDensity
        End Get
        Set(value As Double)
            Me.GroundDensity = value
        End Set
    End Property

    Private Property IGroundSource_GroundHeatCapacity As Double Implements IGroundSource.GroundHeatCapacity
        Get
            Return Me.GroundHeatCapacity
        End Get
        Set(value As Double)
            Me.GroundHeatCapacity = value
        End Set
    End Property

    Private Property IGroundSource_GroutConductivity As Double Implements IGroundSource.GroutConductivity
        Get
            Return Me.GroutConductivity
        End Get
        Set(value As Double)
            Me.GroutConductivity = value
        End Set
    End Property

    Private Property IGroundSource_NumBoreholes As Integer Implements IGroundSource.NumBoreholes
        Get
            Return Me.NumBoreholes
        End Get
        Set(value As Integer)
            Me.NumBoreholes = value
        End Set
    End Property

    Private Property IGroundSource_PipeConductivity As Double Implements IGroundSource.PipeConductivity
        Get
            Return Me.PipeConductivity
        End Get
        Set(value As Double)
            Me.PipeConductivity = value
        End Set
    End Property

    Private Property IGroundSource_PipeInDiameter As Double Implements IGroundSource.PipeInDiameter
        Get
            Return Me.PipeInDiameter
        End Get
        Set(value As Double)
            Me.PipeInDiameter = value
        End Set
    End Property

    Private Property IGroundSource_PipeOutDiameter As Double Implements IGroundSource.PipeOutDiameter
        Get
            Return Me.PipeOutDiameter
        End Get
        Set(value As Double)
            Me.PipeOutDiameter = value
        End Set
    End Property

    Private Property IGroundSource_GroundTemp As Double Implements IGroundSource.GroundTemp
        Get
            Return Me.GroundTemp
        End Get
        Set(value As Double)
            Me.GroundTemp = value
        End Set
    End Property
End Class
