' Stand-in for the host's TPD type library: one item of a results set (a consumption's category and its values for the set's period).
Public Class WrResultItem
    Friend Values As Double()

    Public Property CategoryType As tpdResultCategory
    Public Property Category As String = ""

    ''' <summary>The values, 0-based: one per period (the annual set holds one, the year's sum).</summary>
    Public Function GetValues() As Object
        Return Values
    End Function
End Class
