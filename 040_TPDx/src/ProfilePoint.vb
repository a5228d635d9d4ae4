' Stores X/Y pairs for performance curves and writes them to XML under the names x and y.
' ProfilePoint keeps the two values. Each subclass overrides X and Y to give them grid categories
' and display names, and some also clamp X. Each subclass also overrides ToString to build a label
' from a localised format string, passing Y as the first argument and X as the second.
Imports System.ComponentModel

Public Class ProfilePoint
    Implements IXmlSerialise

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Writes the fields directly, so any overriding setters in subclasses are not run by this
    ''' constructor.
    ''' </summary>
    Public Sub New(xVal As Double, yVal As Double)
        MyBase.New()

        xField = xVal
        yField = yVal
    End Sub

    Private xField As Double = 0.0
    Public Overridable Property X() As Double
        Get
            Return xField
        End Get
        Set(ByVal value As Double)
            xField = value
        End Set
    End Property

    Private yField As Double = 0.0
    Public Overridable Property Y() As Double
        Get
            Return yField
        End Get
        Set(ByVal value As Double)
            yField = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the backing fields, not the properties, so overridden getters play no part in what is
    ''' stored.
    ''' </summary>
    Public Overridable Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("x", xField)
        node.Serialise("y", yField)
    End Sub
End Class

Public Class EfficiencyPoint
    Inherits ProfilePoint

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Assigns through the overridden properties, so any setter logic in the subclass applies to
    ''' the initial values.
    ''' </summary>
    Public Sub New(xVal As Double, yVal As Double)
        MyBase.New()

        X = xVal
        Y = yVal
    End Sub
    <Category("Values"), OurDisplayName("LBL_PartLoad")> Public Overrides Property X() As Double
        Get
            Return MyBase.X
        End Get
        Set(ByVal value As Double)
            MyBase.X = value
        End Set
    End Property
    <Category("Values"), OurDisplayName("LBL_Efficiency")> Public Overrides Property Y() As Double
        Get
            Return MyBase.Y
        End Get
        Set(ByVal value As Double)
            MyBase.Y = value
        End Set
    End Property

    ''' <summary>
    ''' Y fills the first placeholder of the resource format string and X fills the second.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim str As String = rm.GetString("FMT_NumPCAtNumLoad")

        Return String.Format(str, Y.ToString, X.ToString)
    End Function
End Class

Public Class COPPoint
    Inherits ProfilePoint

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(xVal As Double, yVal As Double)
        MyBase.New()
        X = xVal
        Y = yVal
    End Sub
    <Category("Values"), OurDisplayName("LBL_PartLoad")> Public Overrides Property X() As Double
        Get
            Return MyBase.X
        End Get
        Set(ByVal value As Double)
            ' A negative part-load is stored as 0; for example, setting X to -0.2 leaves X at 0.
            ' The constructor goes through this setter, so New COPPoint(-1, 3) ends at (0, 3).
            If value < 0 Then value = 0
            MyBase.X = value
        End Set
    End Property
    <Category("Values"), OurDisplayName("LBL_COP")> Public Overrides Property Y() As Double
        Get
            Return MyBase.Y
        End Get
        Set(ByVal value As Double)
            MyBase.Y = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Dim str As String = rm.GetString("FMT_NumCOPAtNumLoad")

        Return String.Format(str, Y.ToString, X.ToString)
    End Function
End Class

Public Class PVPoint
    Inherits ProfilePoint

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    <Category("Values"), OurDisplayName("LBL_Irradiance")> Public Overrides Property X() As Double
        Get
            Return MyBase.X
        End Get
        Set(ByVal value As Double)
            MyBase.X = value
        End Set
    End Property
    <Category("Values"), OurDisplayName("LBL_Efficiency")> Public Overrides Property Y() As Double
        Get
            Return MyBase.Y
        End Get
        Set(ByVal value As Double)
            MyBase.Y = value
        End Set
    End Property

    ''' <summary>
    ''' A PV point created without arguments starts at X 0 and Y 100.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        X = 0
        Y = 100
    End Sub
    Public Sub New(xVal As Double, yVal As Double)
        MyBase.New()
        X = xVal
        Y = yVal
    End Sub

    Public Overrides Function ToString() As String
        Dim str As String = rm.GetString("FMT_NumPCAtNumIrradiance")

        ' X is formatted through Converter with code 71, while Y uses plain ToString.
        Return String.Format(str, Y.ToString, Converter.GetStringByValue(X, 71))
    End Function
End Class

Public Class TurbinePoint
    Inherits ProfilePoint

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    <Category("Values"), OurDisplayName("LBL_WindSpeedMS")> Public Overrides Property X() As Double
        Get
            Return MyBase.X
        End Get
        Set(ByVal value As Double)
            ' A negative wind speed is clamped to 0, the same way as in COPPoint, and the
            ' constructors also pass through this setter.
            If value < 0 Then value = 0
            MyBase.X = value
        End Set
    End Property
    <Category("Values"), OurDisplayName("LBL_Efficiency")> Public Overrides Property Y() As Double
        Get
            Return MyBase.Y
        End Get
        Set(ByVal value As Double)
            MyBase.Y = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to X 0 and Y 100, like PVPoint.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        X = 0
        Y = 100
    End Sub
    Public Sub New(xVal As Double, yVal As Double)
        MyBase.New()
        X = xVal
        Y = yVal
    End Sub

    Public Overrides Function ToString() As String
        Dim str As String = rm.GetString("FMT_NumPCAtNum")

        ' X is formatted through Converter with code 32 before it is put into the label.
        Return String.Format(str, Y.ToString, Converter.GetStringByValue(X, 32))
    End Function
End Class
