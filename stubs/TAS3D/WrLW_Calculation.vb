' Stand-in for the host's TAS3D 3D model library: a stored daylight calculation.
Public Class WrLW_Calculation
    Implements ILW_Calculation

    Public Property name As String = "" Implements ILW_Calculation.name
    Public Property groundlux As Double Implements ILW_Calculation.groundlux
    ''' <summary>accuracy, omitExternal, skyType, cloudiness, sunSky, day, hour, minutes, gridSize, margin, height, buildingAngle.</summary>
    Public ReadOnly Parameters As New List(Of Double)
    Public ReadOnly LuxResults As New Dictionary(Of Zone, Double(,))

    Public Sub SetParameters(accuracy As Integer, omitExternal As Integer, skyType As Integer, cloudiness As Integer, sunSky As Integer, day As Integer, hour As Integer, minutes As Integer, gridSize As Single, margin As Single, height As Single, buildingAngle As Integer) Implements ILW_Calculation.SetParameters
        Parameters.Clear()
        Parameters.AddRange({accuracy, omitExternal, skyType, cloudiness, sunSky, day, hour, minutes, gridSize, margin, height, buildingAngle})
    End Sub

    Public Sub SetLuxResults(zone As Zone, points As Double(,)) Implements ILW_Calculation.SetLuxResults
        LuxResults(zone) = points
    End Sub
End Class
