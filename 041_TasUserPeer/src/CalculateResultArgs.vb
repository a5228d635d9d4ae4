''' <summary>
''' What a zone's point result is worked out from: the hourly radiation of the weather year (indexed
''' by hour of the year) and the direct and diffuse mapping efficiencies of the calibration.
''' </summary>
Public Class CalculateResultArgs
    Public Property MapDirect As Double
    Public Property MapDiffuse As Double
    Public Property peakDirDiffRatio As Double = 2
    Public Property GlobalRadiation As Single()
    Public Property DiffuseRadiation As Single()

    Public Sub New()
    End Sub

    Public Sub New(ByVal wzdData As WizardData)
        MapDirect = wzdData.MapDirectEff
        MapDiffuse = wzdData.MapDiffuseEff
        GlobalRadiation = wzdData.Weather.GlobalRadiation
        DiffuseRadiation = wzdData.Weather.DiffuseRadiation
    End Sub
End Class
