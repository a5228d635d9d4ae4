' Stand-in for the host's TIC type library: one internal condition of the database.
Public Class InternalCondition
    Friend ReadOnly Condition As TBD.InternalCondition

    Friend Sub New(condition As TBD.InternalCondition)
        Me.Condition = condition
    End Sub
End Class
