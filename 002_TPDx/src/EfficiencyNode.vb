' Presents a ProfilePoint as a tree node with X and Y editable as text, where setters write parsed
' values to both the point and a cached copy that the getters read.
Imports EDSL.Controls.Tree

Public Class EfficiencyNode
    Inherits Node


    ''' <summary>
    ''' Copied from the point at construction, so changes made to the point elsewhere don't show in
    ''' X or Y.
    ''' </summary>
    Protected xField, yField As Double

    Protected effPointField As ProfilePoint


    Public Sub New(ByVal point As ProfilePoint)
        effPointField = point
        xField = point.X
        yField = point.Y
    End Sub

    Public ReadOnly Property ThePoint() As ProfilePoint
        Get
            Return effPointField
        End Get
    End Property

    Public Overridable Property X() As String
        Get
            Return xField.ToString
        End Get
        Set(ByVal value As String)
            Dim i As Double
            ' Text that doesn't parse as a Double is ignored, leaving the point and the cache
            ' unchanged.
            If Double.TryParse(value, i) Then
                effPointField.X = CDbl(value)
                xField = CDbl(value)
            End If
        End Set
    End Property

    Public Overridable Property Y() As String
        Get
            Return yField.ToString
        End Get
        Set(ByVal value As String)
            Dim i As Double
            If Double.TryParse(value, i) Then
                effPointField.Y = CDbl(value)
                yField = CDbl(value)
            End If
        End Set
    End Property
End Class
