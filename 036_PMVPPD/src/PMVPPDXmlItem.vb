''' <summary>
''' The settings of one calculation, saved as Report XMLs\&lt;name&gt;PMVPPD.xml next to the TSD: the zones reported
''' and the inputs; read back when the same TSD is opened again.
''' </summary>
Public Class PMVPPDXmlItem
    Public Property PMVPPDZoneItemList As New List(Of Form1.ZoneItem)
    Public Property StartDay As Integer
    Public Property EndDay As Integer
    Public Property MetRate As Double
    Public Property ExtWork As Double
    Public Property LowerAirSpeed As Double
    Public Property UpperAirSpeed As Double
    Public Property LowerClo As Double
    Public Property UpperClo As Double
    Public Property OutputGraphs As Boolean
    Public Property OutputHourly As Boolean
    Public Property PMVIntervalIsPoint5 As Boolean
End Class
