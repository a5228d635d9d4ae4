' Defines two-value curve points. ProfilePoint holds an X/Y pair and writes it to XML as x and y.
' Each subclass overrides X and Y only to attach grid categories and labels, optionally clamp X,
' and format itself for display. Because the subclass constructors assign through the overridden
' properties, any clamp also applies to values passed to a constructor.
Imports System.ComponentModel
Public Class ProfilePoint
    Implements IXmlSerialise

    Public Sub New()
        'Blank constructor.
    End Sub

    Public Sub New(xVal As Double, yVal As Double)
        X = xVal
        Y = yVal
    End Sub

    Private xField As Double = 0
    Public Overridable Property X() As Double
        Get
            Return Me.xField
        End Get
        Set(value As Double)
            Me.xField = value
        End Set
    End Property

    Private yField As Double = 0
    Public Overridable Property Y() As Double
        Get
            Return Me.yField
        End Get
        Set(value As Double)
            Me.yField = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the backing fields directly, so the saved values are whatever the setters last
    ''' stored, including any clamping done by a subclass.
    ''' </summary>
    Public Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("x", xField)
        node.Serialise("y", yField)
    End Sub

End Class

Public Class EfficiencyPoint
    Inherits ProfilePoint

    Public Sub New()
    End Sub

    Public Sub New(xVal As Double, yVal As Double)
        X = xVal
        Y = yVal
    End Sub

    <Category("Values")>
    <OurDisplayName("LBL_PartLoad")>
    Public Overrides Property X() As Double
        Get
            Return MyBase.X
        End Get
        Set(value As Double)
            MyBase.X = value
        End Set
    End Property

    <Category("Values")>
    <OurDisplayName("LBL_Efficiency")>
    Public Overrides Property Y() As Double
        Get
            Return MyBase.Y
        End Get
        Set(value As Double)
            MyBase.Y = value
        End Set
    End Property

    ''' <summary>
    ''' Y is passed before X, so the efficiency value fills the first number of the format and the
    ''' part load the second.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return tpdxMisc.FmtStr("FMT_NumPCAtNumLoad", Y.ToString(), X.ToString())
    End Function
End Class

Public Class COPPoint
    Inherits ProfilePoint

    Public Sub New()
    End Sub

    Public Sub New(xVal As Double, yVal As Double)
        X = xVal
        Y = yVal
    End Sub

    <Category("Values")>
    <OurDisplayName("LBL_PartLoad")>
    Public Overrides Property X() As Double
        Get
            Return MyBase.X
        End Get
        Set(value As Double)
            ' Negative part loads are stored as 0. For example, New COPPoint(-0.2, 3) holds X = 0
            ' and Y = 3; Y itself is never clamped.
            If value < 0 Then
                value = 0
            End If
            MyBase.X = value
        End Set
    End Property

    <Category("Values")>
    <OurDisplayName("LBL_COP")>
    Public Overrides Property Y() As Double
        Get
            Return MyBase.Y
        End Get
        Set(value As Double)
            MyBase.Y = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return tpdxMisc.FmtStr("FMT_NumCOPAtNumLoad", Y.ToString(), X.ToString())
    End Function
End Class

Public Class PVPoint
    Inherits ProfilePoint

    <Category("Values")>
    <OurDisplayName("LBL_Irradiance")>
    Public Overrides Property X() As Double
        Get
            Return MyBase.X
        End Get
        Set(value As Double)
            MyBase.X = value
        End Set
    End Property

    <Category("Values")>
    <OurDisplayName("LBL_Efficiency")>
    Public Overrides Property Y() As Double
        Get
            Return MyBase.Y
        End Get
        Set(value As Double)
            MyBase.Y = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the base, efficiency and COP points, which start with both values at 0, a blank PV
    ''' point starts at X = 0 and Y = 100.
    ''' </summary>
    Public Sub New()
        X = 0
        Y = 100
    End Sub

    Public Sub New(xVal As Double, yVal As Double)
        X = xVal
        Y = yVal
    End Sub

    Public Overrides Function ToString() As String
        ' Irradiance goes through Converter with unit code 71, while Y is printed as a plain
        ' number.
        Return tpdxMisc.FmtStr("FMT_NumPCAtNumIrradiance", Y.ToString(), Converter.GetStringByValue(X, 71, 0, -1))
    End Function
End Class

Public Class TurbinePoint
    Inherits ProfilePoint

    <Category("Values")>
    <OurDisplayName("LBL_WindSpeedMS")>
    Public Overrides Property X() As Double
        Get
            Return MyBase.X
        End Get
        Set(value As Double)
            ' Negative wind speeds are stored as 0, so New TurbinePoint(-3, 50) holds X = 0 and Y
            ' = 50.
            If value < 0 Then
                value = 0
            End If
            MyBase.X = value
        End Set
    End Property

    <Category("Values")>
    <OurDisplayName("LBL_Efficiency")>
    Public Overrides Property Y() As Double
        Get
            Return MyBase.Y
        End Get
        Set(value As Double)
            MyBase.Y = value
        End Set
    End Property

    ''' <summary>
    ''' A blank turbine point starts at X = 0 and Y = 100, the same as a PV point.
    ''' </summary>
    Public Sub New()
        X = 0
        Y = 100
    End Sub

    Public Sub New(xVal As Double, yVal As Double)
        X = xVal
        Y = yVal
    End Sub

    Public Overrides Function ToString() As String
        ' X is formatted through Converter with unit code 32, and Y is printed as a plain number.
        Return tpdxMisc.FmtStr("FMT_NumPCAtNum", Y.ToString(), Converter.GetStringByValue(X, 32, 0, -1))
    End Function
End Class
