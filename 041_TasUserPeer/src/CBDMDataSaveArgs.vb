''' <summary>
''' What to save: the zones, the folder, the wizard data saved with each zone, and the file name when all
''' zones go into one file (Nothing: one file per zone).
''' </summary>
Public Class CBDMDataSaveArgs
    Public Property Zones As List(Of CBDMZone)
    Public Property DirectoryName As String
    Public Property WzdData As WizardData
    Public Property SingleFileName As String

    Public Sub New(ByVal zones As List(Of CBDMZone), ByVal directoryName As String, ByVal wzdData As WizardData, ByVal singleFileName As String)
        Me.Zones = zones
        Me.DirectoryName = directoryName
        Me.WzdData = wzdData
        Me.SingleFileName = singleFileName
    End Sub
End Class
