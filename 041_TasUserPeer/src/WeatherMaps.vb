''' <summary>
''' Direct and diffuse scale factors, as whole numbers, from WeatherCalibrator.CalculateCalibration.
''' </summary>
Public Structure WeatherMaps
    Dim Direct, Diffuse As Integer
End Structure
