' Stand-in for the host's TBD type library: CoolingDesignDay as ICoolingDesignDay (004 reaches it through the interface).
Partial Public Class CoolingDesignDay
    Implements ICoolingDesignDay

    Private ReadOnly Property ICoolingDesignDay_name As String Implements ICoolingDesignDay.name
        Get
            Return name
        End Get
    End Property
End Class
