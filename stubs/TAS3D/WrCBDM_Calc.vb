' Stand-in for the host's TAS3D 3D model library: one stored CBDM calculation: its settings and a result table per zone.
Public Class WrCBDM_Calc
    Public Property name As String = ""
    Public Property description As String = ""
    Public Property weatherFileName As String = ""
    Public Property acceptableLuxLevel As Double
    Public Property excessiveLuxLevel As Double
    Public Property targetLuxLevel As Double
    Public Property timeStamp As String = ""
    Public Property gridSize As Single
    Public Property areaMargin As Single
    Public Property workingPlaneHeight As Single
    Public Property accuracy As Integer

    ''' <summary>Result table (points by columns) per zone GUID.</summary>
    Public ReadOnly Results As New Dictionary(Of String, Double(,))(StringComparer.OrdinalIgnoreCase)

    Public Sub SetCBDMResult(zoneGuid As String, values As Array)
        Dim table(values.GetUpperBound(0), values.GetUpperBound(1)) As Double
        For i = 0 To values.GetUpperBound(0)
            For j = 0 To values.GetUpperBound(1)
                table(i, j) = CDbl(values.GetValue(i, j))
            Next
        Next
        Results(zoneGuid) = table
    End Sub

    ''' <summary>The table set for the zone, or Nothing.</summary>
    Public Function GetCBDMResult(zoneGuid As String) As Double(,)
        Dim table As Double(,) = Nothing
        Results.TryGetValue(zoneGuid, table)
        Return table
    End Function
End Class
