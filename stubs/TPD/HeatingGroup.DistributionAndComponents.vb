' Stand-in for the host's TPD type library: HeatingGroup (plant component).
Partial Public Class HeatingGroup
    Public Property MinimumReturnTemp As Double
    Public Property Capacity As Double
    Public Property DistributionEfficiency As New ProfileData
    Public Property DistributionHeatLossProfile As New ProfileData
    Public Property UseDistributionHeatLossProfile As Integer
    Public Property VariableFlowCapacity As Integer

    ''' <summary>The components set to this group (anywhere in the document), 1-based.</summary>
    Public Function GetComponentCount() As Integer
        Return Members("HeatingGroup").Count
    End Function

    Public Function GetComponent(index As Integer) As Object
        Return Members("HeatingGroup").ElementAtOrDefault(index - 1)
    End Function
End Class
