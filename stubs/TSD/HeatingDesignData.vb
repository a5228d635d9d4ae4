' Stand-in for the host's TSD type library: the results of one heating design day.
Public Class HeatingDesignData
    Inherits DesignData
End Class
