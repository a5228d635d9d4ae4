' Stand-in for the host's TPD type library: a value that is either given or sized by the host.
Partial Public Class SizedVariable
    Implements ISizedVariable
    Implements ISizedFlowVariable

    Friend ReadOnly DesignConditions As New List(Of DesignConditionLoad)
    Public Property SizeValue1 As Double
    Public Property SizeValue2 As Double
    Public Property Method As Integer

    Public Sub AddDesignCondition(condition As Object)
        Dim d = CType(condition, DesignConditionLoad)
        If d IsNot Nothing AndAlso Not DesignConditions.Contains(d) Then DesignConditions.Add(d)
    End Sub

    Public Sub RemoveDesignCondition(condition As Object)
        DesignConditions.Remove(TryCast(condition, DesignConditionLoad))
    End Sub

    Public Function GetDesignConditionCount() As Integer
        Return DesignConditions.Count
    End Function

    Public Function GetDesignCondition(index As Integer) As DesignConditionLoad
        Return DesignConditions.ElementAtOrDefault(index - 1)
    End Function

    Private Property ISizedVariable_Type As tpdSizedVariable Implements ISizedVariable.Type
        Get
            Return Me.Type
        End Get
        Set(value As tpdSizedVariable)
            Me.Type = value
        End Set
    End Property

    Private Property ISizedVariable_SizeFraction As Double Implements ISizedVariable.SizeFraction
        Get
            Return Me.SizeFraction
        End Get
        Set(value As Double)
            Me.SizeFraction = value
        End Set
    End Property

    Private Sub ISizedVariable_AddDesignCondition(condition As Object) Implements ISizedVariable.AddDesignCondition
        Me.AddDesignCondition(condition)
    End Sub

    Private Property ISizedFlowVariable_SizeValue1 As Double Implements ISizedFlowVariable.SizeValue1
        Get
            Return Me.SizeValue1
        End Get
        Set(value As Double)
            Me.SizeValue1 = value
        End Set
    End Property

    Private Property ISizedFlowVariable_SizeValue2 As Double Implements ISizedFlowVariable.SizeValue2
        Get
            Return Me.SizeValue2
        End Get
        Set(value As Double)
            Me.SizeValue2 = value
        End Set
    End Property

    Private Sub ISizedVariable_RemoveDesignCondition(condition As Object) Implements ISizedVariable.RemoveDesignCondition
        Me.RemoveDesignCondition(condition)
    End Sub
End Class
