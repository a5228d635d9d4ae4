''' <summary>
''' Holds one zone's name, identifiers and indices with its peak heating, cooling and flow values.
''' </summary>
Public Class resultsData
    Public zoneName As String
    Public guid As String
    Public tpdIndex As String
    Public tbdIndex As String
    Public peakHeat As Single
    Public peakCool As Single
    Public flow As Single
End Class
