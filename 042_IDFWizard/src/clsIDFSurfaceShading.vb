''' <summary>
''' Keeps per-day shading records for one named surface. GetDay searches ShadingDays linearly by day
''' number and returns the first match. When there is no match it creates, appends and returns a new
''' record, so it never returns Nothing.
''' </summary>
Public Class clsIDFSurfaceShading

  Public SurfaceName As String
  Public SurfaceIndex As Integer
  Public IsFenestration As Boolean = False
  Public ShadingDays As New List(Of clsIDFDayShading)

  Public Sub New(sn As String)
    SurfaceName = sn
  End Sub

  Public Function GetDay(dayno As Integer) As clsIDFDayShading

    For Each ID As clsIDFDayShading In ShadingDays
      If ID.Day = dayno Then Return ID
    Next

    'did not find so add it
    Dim NewID As New clsIDFDayShading
    NewID.Day = dayno
    ShadingDays.Add(NewID)
    Return NewID

  End Function

End Class
