' Holds the ventilation settings that Zone and ZoneGroup each reference, as a plain XML-mapped
' value object with no behaviour of its own. Every setting starts at a built-in default set by a
' field initializer, and each property only reads or replaces its backing field. The XML
' serializer builds the object with the parameterless constructor and then assigns only the
' elements it finds, so any setting missing from the XML keeps the default shown here.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

''' <summary>
''' COM exposure and XML serialization both depend on the implicit public parameterless constructor,
''' and XmlType places the elements in the same schema namespace as the other generator data
''' classes.
''' </summary>
<Serializable()>
<ComClass()>
<GeneratedCode("xsd", "2.0.50727.42")>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://www.cydafen.net/GeneratorData.xsd")>
Public Class VentFunctionParams

    ''' <summary>
    ''' Defaults apply only to freshly built objects. A later property set, or an element present in
    ''' the XML, overrides them without any range check, so zero or negative values are accepted.
    ''' </summary>
    Private occupiedPeakFlowField As Single = 1

    ''' <summary>
    ''' Held as text rather than a number, so the stored value is whatever string was last assigned.
    ''' Nothing here checks that it parses as an integer.
    ''' </summary>
    Private cO2LowerField As String = "750"

    Private cO2UpperField As String = "1250"

    Private nightPeakFlowField As Single = 1

    Private previousDayPeakField As Single = 24.0F

    Private deltaTCutOffField As Single = 2.5F

    Private outsideCutOffField As Single = 12

    Public Property OccupiedPeakFlow() As Single
        Get
            Return Me.occupiedPeakFlowField
        End Get
        Set(ByVal value As Single)
            Me.occupiedPeakFlowField = value
        End Set
    End Property

    ''' <summary>
    ''' The XML element is typed as schema integer while the member stays a String. Callers that
    ''' need arithmetic must convert it themselves, and the defaults 750 and 1250 are written out as
    ''' that text.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>
    Public Property CO2Lower() As String
        Get
            Return Me.cO2LowerField
        End Get
        Set(ByVal value As String)
            Me.cO2LowerField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>
    Public Property CO2Upper() As String
        Get
            Return Me.cO2UpperField
        End Get
        Set(ByVal value As String)
            Me.cO2UpperField = value
        End Set
    End Property

    Public Property NightPeakFlow() As Single
        Get
            Return Me.nightPeakFlowField
        End Get
        Set(ByVal value As Single)
            Me.nightPeakFlowField = value
        End Set
    End Property

    Public Property PreviousDayPeak() As Single
        Get
            Return Me.previousDayPeakField
        End Get
        Set(ByVal value As Single)
            Me.previousDayPeakField = value
        End Set
    End Property

    Public Property DeltaTCutOff() As Single
        Get
            Return Me.deltaTCutOffField
        End Get
        Set(ByVal value As Single)
            Me.deltaTCutOffField = value
        End Set
    End Property

    Public Property OutsideCutOff() As Single
        Get
            Return Me.outsideCutOffField
        End Get
        Set(ByVal value As Single)
            Me.outsideCutOffField = value
        End Set
    End Property

End Class
