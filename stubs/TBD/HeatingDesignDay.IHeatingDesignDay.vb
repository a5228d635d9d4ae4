' Stand-in for the host's TBD type library: HeatingDesignDay as IHeatingDesignDay (004 reaches it through the interface).
Partial Public Class HeatingDesignDay
    Implements IHeatingDesignDay

    Private ReadOnly Property IHeatingDesignDay_name As String Implements IHeatingDesignDay.name
        Get
            Return name
        End Get
    End Property
End Class
