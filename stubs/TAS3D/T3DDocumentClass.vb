' Stand-in for the host's TAS3D 3D model library: the creatable class of a 3D model document.
Public Class T3DDocumentClass
    Inherits T3DDocument
End Class
