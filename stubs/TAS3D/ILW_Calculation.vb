' Stand-in for the host's TAS3D 3D model library: a stored daylight calculation (its settings and its points' lux per zone).
Public Interface ILW_Calculation
    Property name As String
    Property groundlux As Double
    Sub SetParameters(accuracy As Integer, omitExternal As Integer, skyType As Integer, cloudiness As Integer, sunSky As Integer, day As Integer, hour As Integer, minutes As Integer, gridSize As Single, margin As Single, height As Single, buildingAngle As Integer)
    Sub SetLuxResults(zone As Zone, points As Double(,))
End Interface
