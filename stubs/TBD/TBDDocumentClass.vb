' Stand-in for the host's TBD type library: the creatable class of a building document.
Public Class TBDDocumentClass
    Inherits TBDDocument
End Class
