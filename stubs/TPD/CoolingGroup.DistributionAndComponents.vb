' Stand-in for the host's TPD type library: CoolingGroup (plant component).
Partial Public Class CoolingGroup
    Public Property MaximumReturnTemp As Double
    Public Property Capacity As Double
    Public Property SizeFraction As Double
    Public Property DistributionEfficiency As New ProfileData
    Public Property DistributionHeatGainProfile As New ProfileData
    Public Property UseDistributionHeatGainProfile As Integer
    Public Property VariableFlowCapacity As Integer

    ''' <summary>The components set to this group (anywhere in the document), 1-based.</summary>
    Public Function GetComponentCount() As Integer
        Return Members("CoolingGroup").Count
    End Function

    Public Function GetComponent(index As Integer) As Object
        Return Members("CoolingGroup").ElementAtOrDefault(index - 1)
    End Function
End Class
