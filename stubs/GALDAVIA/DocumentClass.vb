' Stand-in for the host's GALDAVIA weather library: the creatable document class under its second name.
Public Class DocumentClass
    Inherits Document
End Class
