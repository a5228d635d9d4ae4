''' <summary>
''' What frmOutput hands to Form1.OutputToExcel: the target workbook, the column groups to write and
''' the ground solar reflectance for the vertical-surface solar columns.
''' </summary>
Public Class clsExcelOutputSettings
    Public Property Path As String
    Public Property Temperature As Boolean
    Public Property Humidity As Boolean
    Public Property Cloud As Boolean
    Public Property Wind As Boolean
    Public Property SolarHorizontal As Boolean
    Public Property SolarVertical As Boolean
    Public Property GSR As Single

    Public Sub New(Path As String, Temperature As Boolean, Humidity As Boolean, Cloud As Boolean, Wind As Boolean,
                   SolarHorizontal As Boolean, SolarVertical As Boolean, GSR As Single)
        Me.Path = Path
        Me.Temperature = Temperature
        Me.Humidity = Humidity
        Me.Cloud = Cloud
        Me.Wind = Wind
        Me.SolarHorizontal = SolarHorizontal
        Me.SolarVertical = SolarVertical
        Me.GSR = GSR
    End Sub
End Class
