' Stand-in for the host's TPD type library: a sized flow rate (a sized value with its flow-rate settings).
Public Class SizedFlowVariable
    Inherits SizedVariable
End Class
