''' <summary>
''' Wraps a ProfilePoint as a tree node that shows its X and Y as editable text; each setter applies
''' a value to both the point and a cached double only when the text parses as a number.
''' </summary>
Public Class EfficiencyNode
Inherits EDSL.Controls.Tree.Node

  Public Sub New(point As ProfilePoint)
    effPointField = point
    xField = point.X
    yField = point.Y
  End Sub

  ''' <summary>
  ''' These are copied at construction and read by the getters, so changes made directly to the
  ''' point afterward are not shown.
  ''' </summary>
  Protected xField As Double
  Protected yField As Double
  Protected effPointField As ProfilePoint

  Public ReadOnly Property ThePoint As ProfilePoint
    Get
      Return effPointField
    End Get
  End Property

  Public Overridable Property X As String
    Get
      Return xField.ToString()
    End Get
    Set(value As String)
      Dim val As Double
      If Double.TryParse(value, val) Then
        effPointField.X = CDbl(value)
        xField = CDbl(value)
      End If
    End Set
  End Property

  Public Overridable Property Y As String
    Get
      Return yField.ToString()
    End Get
    Set(value As String)
      Dim val As Double
      If Double.TryParse(value, val) Then
        effPointField.Y = CDbl(value)
        yField = CDbl(value)
      End If
    End Set
  End Property

End Class
