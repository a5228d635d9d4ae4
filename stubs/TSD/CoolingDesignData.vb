' Stand-in for the host's TSD type library: the results of one cooling design day.
Public Class CoolingDesignData
    Inherits DesignData
End Class
